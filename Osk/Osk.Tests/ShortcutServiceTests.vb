Imports Xunit

Public Class ShortcutServiceTests

    Const WM_HOTKEY As Integer = &H312

    Private Shared Sub PressHotKey(ByVal id As Integer)
        Dim handled As Boolean
        ' Calling the hook directly needs no window or registered hot key; only msg and wParam are
        ' read.
        ShortcutService.WndProc(IntPtr.Zero, WM_HOTKEY, New IntPtr(id), IntPtr.Zero, handled)
    End Sub

    <Fact>
    Public Sub PressedShortcutTogglesItsValueOnlyWhileEnabled()
        UIModel.ShowKeyboardShortcut = New ShortcutInfo(CType(75, ShortcutKey), ShortcutModifierKeys.Control)
        UIModel.ShowBalloonTabShortcut = New ShortcutInfo(CType(84, ShortcutKey), ShortcutModifierKeys.Control)
        UIModel.ShowKeyboard = True
        UIModel.ShowBalloonTab = True

        ' Id 1 sends ShowKeyboardShortcut itself, which the handler matches by reference and
        ' answers by toggling ShowKeyboard.
        PressHotKey(1)
        Assert.False(UIModel.ShowKeyboard)
        Assert.True(UIModel.ShowBalloonTab)
        ' Any id other than 1 toggles the tab.
        PressHotKey(2)
        Assert.False(UIModel.ShowBalloonTab)

        ShortcutService.Enabled = False
        PressHotKey(1)
        ' This is turned back on before the assert, so a failure can't leave the shared flag off.
        ShortcutService.Enabled = True
        Assert.False(UIModel.ShowKeyboard)
    End Sub

End Class
