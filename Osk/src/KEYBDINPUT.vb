' Win32 keyboard input record, sequential so native code reads the fields in declared order.
Imports System.Runtime.InteropServices

<StructLayout(LayoutKind.Sequential)> _
Public Structure KEYBDINPUT
    Public wVk As UShort
    Public wScan As UShort
    Public dwFlags As UInteger
    Public time As UInteger
    Public dwExtraInfo As IntPtr
End Structure
