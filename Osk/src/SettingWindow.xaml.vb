' Drives the settings window. On load it fills the theme, click sound, location and monitor lists
' from folders, an enum and the attached screens. The two shortcut boxes record a key press into
' UIModel. Apply saves through UIModel.Instance and Cancel reloads through it. Closing only hides
' the window and turns ShortcutService back on, so the same instance can be shown again.
Imports System.Windows
Imports System.IO
Imports System.Collections.ObjectModel
Imports System.Windows.Input
Imports System.ComponentModel

Partial Public Class SettingWindow


    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnApply.Click
        UIModel.Instance.SaveSettings()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnCancel.Click
        ' LoadSettings is called here instead of SaveSettings, so changes made in this window are
        ' not written.
        UIModel.Instance.LoadSettings()
        Me.Close()
    End Sub


    Private Sub txtShowHideKeyboardShortcut_PreviewKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles txtShowHideKeyboardShortcut.PreviewKeyDown
        ' Marking every key handled stops the text box from taking the typed text. It then shows
        ' only the bound shortcut.
        e.Handled = True

        ' A modifier pressed on its own records nothing. The shortcut is taken when a non-modifier
        ' key arrives, together with the modifiers held at that moment.
        ' While Alt is held WPF reports Key.System and puts the real key in SystemKey.
        Dim pressed As Key = If(e.Key = Key.System, e.SystemKey, e.Key)
        If pressed = Key.LeftShift OrElse pressed = Key.RightShift _
            OrElse pressed = Key.LeftCtrl OrElse pressed = Key.RightCtrl _
            OrElse pressed = Key.LeftAlt OrElse pressed = Key.RightAlt _
            OrElse pressed = Key.LWin OrElse pressed = Key.RWin Then
            Exit Sub
        End If


        ' The WPF key becomes a Win32 virtual-key code and the held modifiers are cast straight
        ' across. ShortcutKey and ShortcutModifierKeys must share those numeric values. Example:
        ' with Ctrl and Shift held, pressing F5 stores VirtualKeyFromKey(Key.F5) with the
        ' modifiers Control Or Shift.
        UIModel.ShowKeyboardShortcut = New ShortcutInfo(CType(KeyInterop.VirtualKeyFromKey(pressed), ShortcutKey), CType(Keyboard.Modifiers, ShortcutModifierKeys))


    End Sub



    ''' <summary>
    ''' Cancelling the close keeps the window alive. Apply and Cancel call Close, so they end up
    ''' here too.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ShortcutService.Enabled = True
        Me.Hide()
        e.Cancel = True
    End Sub

    Private Sub btnSetShowKeyboardShortcutToNone_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnSetShowKeyboardShortcutToNone.Click
        ' The parameterless ShortcutInfo is the value this window stores for no shortcut.
        UIModel.ShowKeyboardShortcut = New ShortcutInfo()
    End Sub

    Private Sub btnSetShowTabShortcutToNone_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnSetShowTabShortcutToNone.Click
        UIModel.ShowBalloonTabShortcut = New ShortcutInfo()
    End Sub

    ''' <summary>
    ''' Uses the same capture rules as the keyboard shortcut box, but writes the balloon tab
    ''' shortcut.
    ''' </summary>
    Private Sub txtShowHideTabShortcut_PreviewKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles txtShowHideTabShortcut.PreviewKeyDown
        e.Handled = True

        ' While Alt is held WPF reports Key.System and puts the real key in SystemKey.
        Dim pressed As Key = If(e.Key = Key.System, e.SystemKey, e.Key)
        If pressed = Key.LeftShift OrElse pressed = Key.RightShift _
            OrElse pressed = Key.LeftCtrl OrElse pressed = Key.RightCtrl _
            OrElse pressed = Key.LeftAlt OrElse pressed = Key.RightAlt _
            OrElse pressed = Key.LWin OrElse pressed = Key.RWin Then
            Exit Sub
        End If

        UIModel.ShowBalloonTabShortcut = New ShortcutInfo(CType(KeyInterop.VirtualKeyFromKey(pressed), ShortcutKey), CType(Keyboard.Modifiers, ShortcutModifierKeys))
    End Sub


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Public Sub SettingWindow_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles Me.Loaded

        ' Each subfolder of Resources\Themes is offered as one theme name. GetDirectories throws
        ' if the folder does not exist.
        Dim dir As DirectoryInfo = New DirectoryInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Resources\\Themes"))
        Dim arr() As DirectoryInfo = dir.GetDirectories()

        Dim themeNames As ObservableCollection(Of String) = New ObservableCollection(Of String)
        For Each di As DirectoryInfo In arr
            themeNames.Add(di.Name)
        Next
        Me.cbKeyboardTheme.ItemsSource = themeNames

        Dim audioDir As DirectoryInfo = New DirectoryInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Resources\\Audios"))
        Dim themeAudioName As ObservableCollection(Of String) = New ObservableCollection(Of String)
        ' Only .wav files are listed, by file name without their folder.
        For Each fi As FileInfo In audioDir.GetFiles("*.wav")
            themeAudioName.Add(fi.Name)
        Next

        Me.cbClickSoundFile.ItemsSource = themeAudioName
        Me.cbLocation.ItemsSource = System.Enum.GetValues(GetType(KeyboardLocation))
        ' These Screen objects come in the same AllScreens order that ScreenIndexConverter uses.
        Me.cbMonitor.ItemsSource = System.Windows.Forms.Screen.AllScreens
    End Sub
End Class
