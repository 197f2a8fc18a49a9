''' <summary>
''' The rules of clsLayout that Magnify, Locked Cursor and the size presets rest on, on the
''' 1280x1024 desktop of the X display that .ci/run starts, with the real pointer.
''' </summary>
Public Class LayoutTests

    <Fact>
    Public Sub TheZoomAreaIsTheBoxDividedByTheFactor()
        ' The zoom area is the box size over the factor: 400x300 at 2 gives 200x150, and at 4
        ' gives 100x75.
        Dim Layout As New clsLayout(2, Point.Empty, New Size(400, 300))
        Assert.Equal(New Rectangle(0, 0, 200, 150), Layout.ZoomArea)
        Layout.ZoomFactor = 4
        Assert.Equal(New Rectangle(0, 0, 100, 75), Layout.ZoomArea)
    End Sub

    <Fact>
    Public Sub AtTheDesktopsEdgesTheOriginIsClampedAndTheCursorMovesOffCentre()
        Dim Layout As New clsLayout(2, Point.Empty, New Size(400, 300))
        ' With offset (-7, -5) and the pointer at (640, 500), the origin is (640 - 100, 500 - 75)
        ' and the cursor sits at (100 - 7, 75 - 5); near (30, 40) the origin clamps to (0, 0), and
        ' near (1270, 1020) it clamps to (1280 - 200, 1024 - 150), so the cursor moves off centre
        ' by the clamped amount.
        Layout.ZoomCursorOffset(-7, -5)
        Cursor.Position = New Point(640, 500)
        Assert.Equal(New Point(540, 425), Layout.ZoomOrigion)
        Assert.Equal(New Point(93, 70), Layout.ZoomCursorLocation)
        Cursor.Position = New Point(30, 40)
        Assert.Equal(New Point(-70, -35), Layout.DefaultZoomOrigion)
        Assert.Equal(Point.Empty, Layout.ZoomOrigion)
        Assert.Equal(New Point(93, 70), Layout.DefaultZoomCursorLocation)
        Assert.Equal(New Point(23, 35), Layout.ZoomCursorLocation)
        Cursor.Position = New Point(1270, 1020)
        Assert.Equal(New Point(1080, 874), Layout.ZoomOrigion)
        Assert.Equal(New Point(183, 141), Layout.ZoomCursorLocation)
    End Sub

    <Fact>
    Public Sub TheBoxMovesOutOfThePointersWayAndStaysInsideTheDesktop()
        For Each Pointer As Point In {New Point(640, 512), New Point(5, 5), New Point(1275, 1019)}
            Dim Layout As New clsLayout(2, New Point(500, 400), New Size(300, 300))
            Cursor.Position = Pointer
            Dim Box As New Rectangle(Layout.Location, New Size(300, 300))
            Assert.False(Box.Contains(Pointer))
            Assert.True(Screen.PrimaryScreen.Bounds.Contains(Box))
        Next
    End Sub

    <Fact>
    Public Sub ABoxTooWideForTheDesktopIsCentredAcrossIt()
        ' A box 1000 wide on the 1280-wide desktop is placed at (1280 - 1000) / 2 = 140 wherever
        ' the pointer is; only Y follows the pointer.
        Dim Layout As New clsLayout(2, Point.Empty, New Size(1000, 100))
        Cursor.Position = New Point(100, 100)
        Dim Near As Point = Layout.Location
        Cursor.Position = New Point(1200, 900)
        Dim Far As Point = Layout.Location
        Assert.Equal(140, Near.X)
        Assert.Equal(140, Far.X)
        Assert.True(Far.Y > Near.Y)
    End Sub

End Class
