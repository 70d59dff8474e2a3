Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Windows.Interop

''' <summary>
''' Registers UIModel's two shortcuts as system-wide hot keys for one window. While Enabled, a
''' pressed hot key raises ShortcutPressed, which shows or hides the keyboard or the tab.
''' </summary>
Public Class ShortcutService

    Const WM_HOTKEY As Integer = &H312
    Const SHOW_KEYBOARD_ID As Integer = 1
    Const SHOW_BALLOON_TAB_ID As Integer = 2

    Private Shared mEnabled As Boolean = True
    Private Shared mHandle As IntPtr = IntPtr.Zero

    ''' <summary>
    ''' ShortcutModifierKeys' values are RegisterHotKey's MOD_ALT, MOD_CONTROL and MOD_SHIFT, and
    ''' ShortcutKey is its virtual key.
    ''' </summary>
    <DllImport("user32.dll")> _
    Private Shared Function RegisterHotKey(ByVal hWnd As IntPtr, ByVal id As Integer, ByVal fsModifiers As UInteger, ByVal vk As UInteger) As Boolean
    End Function

    <DllImport("user32.dll")> _
    Private Shared Function UnregisterHotKey(ByVal hWnd As IntPtr, ByVal id As Integer) As Boolean
    End Function

    Public Shared Event ShortcutPressed As ShortcutEventHandler

    Shared Sub New()
        AddHandler ShortcutPressed, AddressOf ShortcutService_ShortcutPressed
        AddHandler Settings.StaticPropertyChanged, AddressOf Settings_StaticPropertyChanged
    End Sub

    ''' <summary>
    ''' The settings window turns this off while it is open, so that its shortcut boxes can record.
    ''' </summary>
    Public Shared Property Enabled() As Boolean
        Get
            Return mEnabled
        End Get
        Set(ByVal value As Boolean)
            mEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Registers the shortcuts for the window and listens for its WM_HOTKEY messages.
    ''' </summary>
    Public Shared Sub Start(ByVal window As System.Windows.Window)
        mHandle = New WindowInteropHelper(window).EnsureHandle()
        HwndSource.FromHwnd(mHandle).AddHook(AddressOf WndProc)
        RegisterShortcuts()
    End Sub

    Private Shared Sub Settings_StaticPropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        If String.IsNullOrEmpty(e.PropertyName) OrElse e.PropertyName.EndsWith("Shortcut") Then
            RegisterShortcuts()
        End If
    End Sub

    ''' <summary>
    ''' Does nothing before Start. No shortcut is unregistered and not registered again.
    ''' </summary>
    Private Shared Sub RegisterShortcuts()
        If mHandle = IntPtr.Zero Then Return
        Register(SHOW_KEYBOARD_ID, UIModel.ShowKeyboardShortcut)
        Register(SHOW_BALLOON_TAB_ID, UIModel.ShowBalloonTabShortcut)
    End Sub

    Private Shared Sub Register(ByVal id As Integer, ByVal shortcut As ShortcutInfo)
        UnregisterHotKey(mHandle, id)
        If shortcut.Key <> ShortcutKey.None Then
            RegisterHotKey(mHandle, id, CUInt(shortcut.Modifiers), CUInt(shortcut.Key))
        End If
    End Sub

    ''' <summary>
    ''' The window's message hook. WM_HOTKEY's wParam is the id the shortcut was registered with.
    ''' </summary>
    Friend Shared Function WndProc(ByVal hwnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr, ByRef handled As Boolean) As IntPtr
        If msg = WM_HOTKEY AndAlso mEnabled Then
            RaiseEvent ShortcutPressed(If(wParam.ToInt32() = SHOW_KEYBOARD_ID, UIModel.ShowKeyboardShortcut, UIModel.ShowBalloonTabShortcut))
            handled = True
        End If
        Return IntPtr.Zero
    End Function

    Private Shared Sub ShortcutService_ShortcutPressed(ByVal shortcutInfo As ShortcutInfo)
        If shortcutInfo Is UIModel.ShowKeyboardShortcut Then
            UIModel.ShowKeyboard = Not UIModel.ShowKeyboard
        Else
            UIModel.ShowBalloonTab = Not UIModel.ShowBalloonTab
        End If
    End Sub

End Class
