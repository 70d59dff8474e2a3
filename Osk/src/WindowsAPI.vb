' Appbar message, notification, state and edge codes for the Win32 shell appbar interface, plus a
' rectangle structure whose sequential layout matches the native left, top, right, bottom order.
Imports System.Runtime.InteropServices

Public Enum ABMsg
    ABM_NEW = 0
    ABM_REMOVE = 1
    ABM_QUERYPOS = 2
    ABM_SETPOS = 3
    ABM_GETSTATE = 4
    ABM_GETTASKBARPOS = 5
    ABM_ACTIVATE = 6
    ABM_GETAUTOHIDEBAR = 7
    ABM_SETAUTOHIDEBAR = 8
    ABM_WINDOWPOSCHANGED = 9
    ABM_SETSTATE = 10
End Enum

Public Enum ABNotify
    ABN_STATECHANGE = 0
    ABN_POSCHANGED
    ABN_FULLSCREENAPP
    ABN_WINDOWARRANGE
End Enum

Public Enum ABState
    ABS_MANUAL = 0
    ABS_AUTOHIDE = 1
    ABS_ALWAYSONTOP = 2
    ABS_AUTOHIDEANDONTOP = 3
End Enum

<StructLayout(LayoutKind.Sequential)> _
Public Structure TASKBARRECT
    Public left As Integer
    Public top As Integer
    Public right As Integer
    Public bottom As Integer
End Structure

Public Enum ABEdge
    Left = 0
    Top
    Right
    Bottom
    ''' <summary>
    ''' None follows Bottom implicitly, so it takes the value 4.
    ''' </summary>
    None
End Enum
