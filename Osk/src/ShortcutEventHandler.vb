''' <summary>
''' Callback shape receiving one ShortcutInfo and returning nothing.
''' </summary>
Public Delegate Sub ShortcutEventHandler(ByVal shortcutInfo As ShortcutInfo)
