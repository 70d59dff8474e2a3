''' <summary>
''' Flag bits combine, so Control Or Shift is 6 and stays unambiguous.
''' </summary>
<Flags()> _
Public Enum ShortcutModifierKeys
    None = 0
    Alt = 1
    Control = 2
    Shift = 4
End Enum
