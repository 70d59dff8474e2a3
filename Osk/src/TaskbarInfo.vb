''' <summary>
''' Taskbar edge names, plus a record of edge, appbar state and bounds.
''' </summary>
Public Enum TaskBarEdge
    Left
    Top
    Right
    Bottom
End Enum

Public Structure TaskbarState
    Public T_EDGE As TaskBarEdge
    Public T_STATE As ABState
    Public T_SIZE As System.Windows.Rect
End Structure
