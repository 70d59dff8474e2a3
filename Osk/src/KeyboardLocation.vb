''' <summary>
''' Edges for keyboard placement, saved by name; Settings defaults to Bottom.
''' </summary>
Public Enum KeyboardLocation
    Left
    Top
    Right
    Bottom
End Enum
