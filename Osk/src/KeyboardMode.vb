''' <summary>
''' Keyboard modes, saved by name; Settings starts in Letter and raises changes.
''' </summary>
Public Enum KeyboardMode
    Letter
    Number
    Symbol
End Enum
