''' <summary>
''' A Win32 virtual-key code. Its values are those of System.Windows.Forms.Keys, which
''' ShortcutInfo uses for the key's name; None (0) is no key.
''' </summary>
Public Enum ShortcutKey
    None = 0
End Enum
