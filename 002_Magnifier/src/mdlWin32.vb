''' <summary>
''' Declares the Win32 calls and structures needed to copy screen pixels and read the mouse cursor.
''' BitBlt copies from a device context obtained with GetDC, which must then be given back with
''' ReleaseDC. GetCursorInfo reports the cursor handle and position. GetIconInfo reports the
''' cursor's hotspot and fills two bitmap handles that DeleteObject frees.
''' </summary>
Module mdlWin32


#Region "Win32 Structures"
    ''' <summary>
    ''' Field order and sizes follow the native layout because it is passed ByRef; cbSize must hold
    ''' the structure's size before GetCursorInfo is called.
    ''' </summary>
    Public Structure CursorInfo
        Dim cbSize As Integer
        Dim flags As Integer
        Dim hCursor As IntPtr
        Dim ptScreenPos As myPoint
    End Structure

    Public Structure IconInfo
        ''' <summary>
        ''' The hotspot is the offset of the cursor's active point from its top-left corner.
        ''' </summary>
        Dim fIcon As Boolean
        Dim xHotspot As Integer
        Dim yHotspot As Integer
        Dim hbmMask As IntPtr
        Dim hbmColor As IntPtr
    End Structure

    Public Enum CursorFlags
        ''' <summary>
        ''' Bit set in flags when the cursor is visible; test it with And.
        ''' </summary>
        CURSOR_SHOWING = &H1
    End Enum

    Public Structure myPoint
        Public x As Integer
        Public y As Integer
    End Structure
#End Region


#Region "Win32 Functions"
    Public Declare Function BitBlt Lib "gdi32" (ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As dwRop) As Boolean
    Public Declare Function GetDesktopWindow Lib "user32" () As IntPtr
    Public Declare Function GetDC Lib "user32" (ByVal hWnd As IntPtr) As IntPtr
    Public Declare Function ReleaseDC Lib "user32" (ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As Integer
    Public Declare Function GetCursorInfo Lib "user32" (ByRef pCI As CursorInfo) As Boolean
    Public Declare Function DeleteObject Lib "gdi32" (ByVal hObject As IntPtr) As Boolean  ' free icon info resources
    Public Declare Function GetIconInfo Lib "user32" (ByVal hIcon As IntPtr, ByRef pIconInfo As IconInfo) As Boolean
#End Region

    ''' <summary>
    ''' Win32 raster-operation codes; CAPTUREBLT and NOMIRRORBITMAP are flags combined with a copy
    ''' code such as SRCCOPY using Or.
    ''' </summary>
    Public Enum dwRop As Integer
        BLACKNESS = &H42
        DSTINVERT = &H550009
        CAPTUREBLT = &H40000000
        MERGECOPY = &HC000CA
        MERGEPAINT = &HBB0226
        NOMIRRORBITMAP = &H80000000
        NOTSRCCOPY = &H330008
        NOTSRCERASE = &H1100A6
        PATCOPY = &HF00021
        PATINVERT = &H5A0049
        PATPAINT = &HFB0A09
        SRCCOPY = &HCC0020
        SRCAND = &H8800C6
        SRCERASE = &H440328
        SRCINVERT = &H660046
        SRCPAINT = &HEE0086
        WHITENESS = &HFF0062
    End Enum
End Module
