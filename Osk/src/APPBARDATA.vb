' Native appbar message record, laid out sequentially so fields match the Win32 declared order.
Imports System.Runtime.InteropServices

<StructLayout(LayoutKind.Sequential)> _
Public Structure APPBARDATA
    Public cbSize As Integer
    Public hWnd As IntPtr
    Public uCallbackMessage As Integer
    Public uEdge As Integer
    Public rc As TASKBARRECT
    Public lParam As Boolean
End Structure
