Imports System.Runtime.InteropServices

''' <summary>
''' Wraps user32 calls for finding, moving, styling and closing windows. Windows are addressed
''' either by their exact title, resolved through cHwnd, or by a handle passed as an Integer. The
''' ANSI aliases mean titles are passed as ANSI strings.
''' </summary>
Module Window

    ''' <summary>
    ''' The % and $ suffixes declare Integer and String parameters and return types.
    ''' </summary>
    Private Declare Function FindWindow% Lib "user32" Alias "FindWindowA" (ByVal lpClassName$, ByVal lpWindowName$)
    Private Declare Function EnableWindow% Lib "user32" (ByVal hwnd%, ByVal fEnable%)
    Private Declare Function CloseWindow% Lib "user32" (ByVal hwnd%)
    Private Declare Function MoveWindow% Lib "user32" (ByVal hwnd%, ByVal X%, ByVal Y%, ByVal nWidth%, ByVal nHeight%, ByVal bRepaint%)
    Private Declare Function OpenIcon% Lib "user32" (ByVal hwnd%)
    Private Declare Function WindowFromPoint% Lib "user32" (ByVal xPoint%, ByVal yPoint%)
    Private Declare Function GetCursorPos% Lib "user32" (ByRef lpPoint As POINTAPI)
    Private Declare Function GetWindowText% Lib "user32" Alias "GetWindowTextA" (ByVal hwnd%, ByVal lpString$, ByVal cch%)
    Private Declare Function SetWindowText% Lib "user32" Alias "SetWindowTextA" (ByVal hwnd%, ByVal lpString$)
    Private Declare Function SetFocus% Lib "user32" (ByVal hwnd%)
    Private Declare Function GetWindowRect% Lib "user32" (ByVal hwnd%, ByRef lpRect As RECT)
    Private Declare Function ShowWindow Lib "user32" (ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Integer
    Private Declare Function GetNextWindow Lib "user32" Alias "GetWindow" (ByVal hwnd As Integer, ByVal wFlag As Integer) As Integer
    Private Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As Integer) As Integer
    Private Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer) As Integer
    Private Declare Function GetForegroundWindow Lib "user32" Alias "GetForegroundWindow" () As Integer
    Private Declare Function SetWindowPos Lib "user32.dll" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
    Private Declare Function SetWindowLong Lib "user32.dll" Alias "SetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
    Private Declare Function SetLayeredWindowAttributes Lib "user32.dll" (ByVal hwnd As Integer, ByVal crKey As Integer, ByVal bAlpha As Byte, ByVal dwFlags As Integer) As Integer

    Private Const GWL_EXSTYLE As Integer = (-20)
    Private Const WS_EX_LAYERED As Integer = &H80000
    Private Const WS_EX_TRANSPARENT As Integer = &H20
    Private Const LWA_ALPHA As Integer = &H2
    Private Const LWA_COLORKEY As Integer = &H1

    Private Const WS_BORDER As Integer = &H800000
    Private Const WS_SYSMENU As Integer = &H80000
    Private Const WS_POPUP As Integer = &H80000000
    Private Const WS_CHILD As Integer = &H40000000
    Private Const WS_DLGFRAME As Integer = &H400000
    ''' <summary>
    ''' Equals WS_POPUP Or WS_BORDER Or WS_SYSMENU: &amp;H80000000 + &amp;H800000 + &amp;H80000.
    ''' </summary>
    Private Const WS_POPUPWINDOW As Integer = &H80880000
    Private Const WM_CLOSE As Integer = &H10
    Private Const GWL_STYLE As Short = (-16)

    ''' <summary>
    ''' HWND_TOPMOST and HWND_NOTOPMOST are insert-after values for SetWindowPos, not real window
    ''' handles.
    ''' </summary>
    Private Const HWND_TOPMOST As Integer = -1
    Private Const SWP_SHOWWINDOW As Integer = &H40
    Private Const HWND_NOTOPMOST As Integer = -2
    Private Const WS_EX_TOPMOST As Integer = &H8
    Private Const SWP_NOACTIVATE As Integer = &H10
    Private Const SWP_NOMOVE = &H2
    Private Const SWP_NOSIZE = &H1

    Private Structure POINTAPI
        Dim X%
        Dim Y%
    End Structure
    ''' <summary>
    ''' Matches the Win32 RECT that GetWindowRect fills with the screen coordinates of all four
    ''' edges.
    ''' </summary>
    Private Structure RECT
        Dim Left_Renamed As Integer
        Dim Top As Integer
        Dim Right_Renamed As Integer
        Dim Bottom As Integer
    End Structure
    ''' <summary>
    ''' Same layout as RECT, but GetWindowInfoa stores width in Right_Renamed and height in Bottom
    ''' instead of edge coordinates.
    ''' </summary>
    Structure RECTa
        Dim Left_Renamed As Integer
        Dim Top As Integer
        Dim Right_Renamed As Integer
        Dim Bottom As Integer
    End Structure
    ''' <summary>
    ''' Reads the foreground window's title into a 100-character buffer filled with nulls, then
    ''' strips the unused nulls, so titles come back cut to at most 99 characters.
    ''' </summary>
    Public Function GetActiveWindowTitle$()
        Const size = 100
        Dim s$
        s$ = New String(Chr(0), size)
        GetWindowText(GetForegroundWindow(), s$, size)
        GetActiveWindowTitle$ = Replace(s$, Chr(0), "")
    End Function
    Public Function HideWindow(ByRef lHwnd As Integer, ByRef bVisible As Boolean)
        ' Returns ShowWindow's result, which reports whether the window was visible before the
        ' call, not whether the call succeeded.
        HideWindow = ShowWindow(lHwnd, If(bVisible, 5, 0)) 'SW_SHOW or SW_HIDE
    End Function
    Public Function CloseWindowByHwnd(ByRef lHwnd As Integer) As Integer
        Const WM_CLOSE = &H10
        ' PostMessage only queues WM_CLOSE and returns at once; the target window may still prompt
        ' the user or ignore the request.
        CloseWindowByHwnd = PostMessage(lHwnd, WM_CLOSE, 0, 0)
    End Function
    ''' <summary>
    ''' Walks the window list with GetWindow flag 2 (next window), starting at frm's own handle, and
    ''' returns the first window whose title contains WinTitle. When bIsDialogBox is set, a match
    ''' must also have every WS_POPUPWINDOW style bit or it is skipped; otherwise any title match
    ''' wins. Returns 0 when the walk runs out of windows.
    ''' </summary>
    Public Function FindWindowFromTitleAndStyle(ByRef frm As Form, ByRef WinTitle As String, ByRef CaseSensitive As Boolean, Optional ByRef bIsDialogBox As Boolean = False) As Integer
        Const WS_DLGFRAME = &H400000
        Const WS_POPUPWINDOW = &H80880000

        Dim cTitl As String
        Dim lWndStyle As Integer
        Dim hWndStart As Integer

        hWndStart = frm.Handle.ToInt32

        Do While hWndStart
            ' DoEvents keeps this application's forms responsive while the walk runs.
            Application.DoEvents()
            If Not CaseSensitive Then
                cTitl = LCase(cTitle(hWndStart))
                ' Because WinTitle is passed ByRef, lower-casing it also changes the caller's
                ' variable.
                WinTitle = LCase(WinTitle)
            Else
                cTitl = cTitle(hWndStart)
            End If

            ' InStr returns a 1-based position or 0, so any nonzero value is a match; an empty
            ' WinTitle matches at position 1.
            If InStr(cTitl, WinTitle) Then
                lWndStyle = GetWindowLong(hWndStart, GWL_STYLE) 'Get window style
                ' For example, a style of &H94C80000 masked with &H80880000 gives &H80880000, so
                ' it passes; a window that lacks the border bit would fail.
                If bIsDialogBox And (lWndStyle And WS_POPUPWINDOW) = WS_POPUPWINDOW Then
                    FindWindowFromTitleAndStyle = hWndStart
                    Exit Function
                ElseIf bIsDialogBox Then
                Else
                    FindWindowFromTitleAndStyle = hWndStart
                    Exit Function
                End If
            Else
                FindWindowFromTitleAndStyle = 0
            End If
            hWndStart = GetNextWindow(hWndStart, 2)
        Loop
    End Function
    ''' <summary>
    ''' Does the same walk as FindWindowFromTitleAndStyle without the style filter; the zero check
    ''' at the top ends the loop once GetWindow has no next window.
    ''' </summary>
    Public Function FindWindowThatContains(ByRef frm As Form, ByRef WinTitle As String, ByRef CaseSensitive As Boolean) As Integer
        Dim cTitl As String
        Dim hWndStart As Integer

        hWndStart = frm.Handle.ToInt32
        Do
            Application.DoEvents()
            If hWndStart = 0 Then Exit Do
            If Not CaseSensitive Then
                cTitl = LCase(cTitle(hWndStart))
                WinTitle = LCase(WinTitle)
            Else
                cTitl = cTitle(hWndStart)
            End If

            If InStr(cTitl, WinTitle) Then
                FindWindowThatContains = hWndStart
                Exit Do
            Else
                FindWindowThatContains = 0
            End If
            hWndStart = GetNextWindow(hWndStart, 2)
        Loop
    End Function
    ''' <summary>
    ''' Converts the screen RECT into width, height and top-left corner through the ByRef outputs;
    ''' the return value is GetWindowRect's result, which is nonzero on success.
    ''' </summary>
    Public Function GetWindowInfo(ByRef hwnd As Integer, ByRef OUWidth As Integer, ByRef OUHeight As Integer, ByRef OULeft As Integer, ByRef OUTop As Integer) As Integer
        Dim wInfo As RECT
        GetWindowInfo = GetWindowRect(hwnd, wInfo)
        OUWidth = wInfo.Right_Renamed - wInfo.Left_Renamed
        OUHeight = wInfo.Bottom - wInfo.Top
        OULeft = wInfo.Left_Renamed
        OUTop = wInfo.Top
    End Function
    ''' <summary>
    ''' For edges 100, 50, 740, 530 it returns Left 100, Top 50, Right_Renamed 640 (width) and
    ''' Bottom 480 (height); GetWindowRect's result is discarded.
    ''' </summary>
    Public Function GetWindowInfoa(ByRef hwnd As Integer) As RECTa
        Dim wInfo As RECT
        Dim wInfoRect As RECTa
        GetWindowRect(hwnd, wInfo)
        wInfoRect.Right_Renamed = wInfo.Right_Renamed - wInfo.Left_Renamed
        wInfoRect.Bottom = wInfo.Bottom - wInfo.Top
        wInfoRect.Left_Renamed = wInfo.Left_Renamed
        wInfoRect.Top = wInfo.Top
        GetWindowInfoa = wInfoRect
    End Function
    Public Sub SetWindowTopMost(ByVal iHandle As Integer, ByVal bOnOf As Boolean)
        Dim winfo As RECT
        GetWindowRect(iHandle, winfo)
        If bOnOf Then
            ' With NOMOVE and NOSIZE, the rect values are ignored and only the z-order changes,
            ' and the window is not activated.
            SetWindowPos(iHandle, HWND_TOPMOST, winfo.Left_Renamed, winfo.Top, winfo.Right_Renamed - winfo.Left_Renamed, winfo.Bottom - winfo.Top, SWP_NOACTIVATE Or SWP_NOMOVE Or SWP_NOSIZE)
        Else
            ' Passes the current rect back unchanged, so position and size stay the same while the
            ' window leaves the topmost band and is shown.
            SetWindowPos(iHandle, HWND_NOTOPMOST, winfo.Left_Renamed, winfo.Top, winfo.Right_Renamed - winfo.Left_Renamed, winfo.Bottom - winfo.Top, SWP_SHOWWINDOW)
        End If

    End Sub
    Public Function IsWindowOnTop(ByVal iHandle As Integer)
        Dim exStyle As Long
        exStyle = GetWindowLong(iHandle, GWL_EXSTYLE)
        ' The Integer from GetWindowLong widens to Long, and a nonzero result of And converts to
        ' True.
        If (exStyle And WS_EX_TOPMOST) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' SetLayeredWindowAttributes needs WS_EX_LAYERED, so the style bit is added first and then a
    ''' whole-window alpha is set: 0 is fully transparent and 255 is opaque. Turning off keeps the
    ''' layered bit and only restores alpha 255. An iAlpha outside 0 to 255 raises an overflow error
    ''' when converted to Byte.
    ''' </summary>
    Public Sub SetWindowTransparent(ByVal iHandle As Integer, ByVal bOnOf As Boolean, ByVal iAlpha As Integer)
        Dim lWndLongValue As Integer
        lWndLongValue = GetWindowLong(iHandle, GWL_EXSTYLE)
        If bOnOf Then
            SetWindowLong(iHandle, GWL_EXSTYLE, lWndLongValue Or WS_EX_LAYERED)
            SetLayeredWindowAttributes(iHandle, 0, iAlpha, LWA_ALPHA)
        Else
            SetWindowLong(iHandle, GWL_EXSTYLE, lWndLongValue Or WS_EX_LAYERED)
            SetLayeredWindowAttributes(iHandle, 0, 255, LWA_ALPHA)
        End If
    End Sub
    Public Sub SetWindowGhost(ByVal iHandle As Integer, ByVal bOnOf As Boolean)
        Dim lWndLongValue As Integer
        lWndLongValue = GetWindowLong(iHandle, GWL_EXSTYLE)
        If bOnOf Then
            SetWindowLong(iHandle, GWL_EXSTYLE, lWndLongValue Or WS_EX_TRANSPARENT)
        Else
            ' Clears only the WS_EX_TRANSPARENT bit and keeps every other extended style.
            SetWindowLong(iHandle, GWL_EXSTYLE, lWndLongValue And Not WS_EX_TRANSPARENT)
        End If
    End Sub
    ''' <summary>
    ''' Title-based helpers use cHwnd, which needs the exact full title; an unmatched title gives
    ''' handle 0.
    ''' </summary>
    Public Sub SetFocusTo(ByRef Title As String)
        SetFocus(cHwnd(Title))
    End Sub
    Public Sub SetFocusToByHWND(ByRef hwnd As Integer)
        SetFocus(hwnd)
    End Sub
    Public Sub EnableInputToWindow(ByRef Title As String, ByRef Enabled As Boolean)
        EnableWindow(cHwnd(Title), Enabled)
    End Sub
    Public Sub EnableInputToWindowByHWND(ByRef hwnd As Integer, ByRef Enabled As Boolean)
        EnableWindow(hwnd, Enabled)
    End Sub
    Public Sub MinimizeWindow(ByRef Title As String)
        ' The Win32 CloseWindow minimizes the window rather than closing it; RestoreWindow undoes
        ' this with OpenIcon.
        CloseWindow(cHwnd(Title))
    End Sub
    Public Sub RestoreWindow(ByRef Title As String)
        Call OpenIcon(cHwnd(Title))
    End Sub
    Public Sub ResizeWindow(ByRef Title As String, ByRef W As Integer, ByRef H As Integer)
        Dim nTop As Integer
        Dim nLeft As Integer
        Dim h1 As Integer
        Dim w1 As Integer
        Dim hwnd As Integer
        hwnd = cHwnd(Title)
        Call GetWindowInfo(hwnd, w1, h1, nLeft, nTop)
        ' Keeps the current top-left corner and passes H and W in MoveWindowTo's Height, Width
        ' order; a zero W or H keeps that dimension's current size.
        Call MoveWindowTo(Title, nLeft, nTop, True, H, W)
    End Sub
    ''' <summary>
    ''' A Height or Width of 0 means keep the current size, and since both are ByRef the filled-in
    ''' values flow back to the caller. Returns GetWindowRect's result, not MoveWindow's.
    ''' </summary>
    Public Function MoveWindowToByHWND(ByRef hwnd As Integer, ByRef X As Integer, ByRef Y As Integer, ByRef Repaint As Boolean, Optional ByRef Height As Integer = 0, Optional ByRef Width As Integer = 0) As Integer
        Dim WinRect As RECT
        Dim Retrn As Integer
        Retrn = GetWindowRect(hwnd, WinRect)
        If Height = 0 Then Height = WinRect.Bottom - WinRect.Top
        If Width = 0 Then Width = WinRect.Right_Renamed - WinRect.Left_Renamed
        Call MoveWindow(hwnd, X, Y, Width, Height, Repaint)
        MoveWindowToByHWND = Retrn
    End Function
    Public Function MoveWindowTo(ByRef Title As String, ByRef X As Integer, ByRef Y As Integer, ByRef Repaint As Boolean, Optional ByRef Height As Integer = 0, Optional ByRef Width As Integer = 0) As Integer
        Dim WinRect As RECT
        Dim Retrn As Integer
        ' Looks the window up by title twice, once here for the rect and once for the move.
        Retrn = GetWindowRect(cHwnd(Title), WinRect)
        If Height = 0 Then Height = WinRect.Bottom - WinRect.Top
        If Width = 0 Then Width = WinRect.Right_Renamed - WinRect.Left_Renamed
        Call MoveWindow(cHwnd(Title), X, Y, Width, Height, Repaint)
        MoveWindowTo = Retrn
    End Function
    Public Function TitleOfWindowUnderMouse() As String
        Dim MPoint As POINTAPI
        Dim Hwnd As Integer
        Call GetCursorPos(MPoint)
        ' WindowFromPoint can return a child control, so the text may be a control's caption
        ' rather than a top-level title.
        Hwnd = WindowFromPoint(MPoint.X, MPoint.Y)
        TitleOfWindowUnderMouse = cTitle(Hwnd)
    End Function
    Public Function HwndOfWindowUnderMouse() As String
        Dim MPoint As POINTAPI
        Call GetCursorPos(MPoint)
        ' The Integer handle becomes the function's String result through implicit conversion.
        HwndOfWindowUnderMouse = WindowFromPoint(MPoint.X, MPoint.Y)
    End Function
    Public Sub SetWindowTxt(ByRef Title As String, ByRef Text As String)
        Call SetWindowText(cHwnd(Title), Text)
    End Sub
    Public Function cHwnd(ByRef Title As String) As Integer
        ' vbNullString as the class name matches any class, so only the exact title decides.
        cHwnd = FindWindow(vbNullString, Title)
    End Function
    Public Function cTitle(ByRef hwnd As Integer) As String
        Dim Length As Integer
        Dim Title As String
        Length = 100
        Title = New String(Chr(0), Length)
        GetWindowText(hwnd, Title, Length)
        ' Same 100-character buffer and null stripping as GetActiveWindowTitle, so titles longer
        ' than 99 characters are cut.
        cTitle = Replace(Title, Chr(0), "")
    End Function
End Module
