Imports System.IO
Imports Xunit

' The settings are Shared, so no two tests may run at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class SettingsTests

    ''' <summary>
    ''' This is the Resources\Settings.xml beside the UIModel assembly, the file that SaveSettings
    ''' writes and MissingFileKeepsTheValues deletes.
    ''' </summary>
    Private Shared ReadOnly SettingsFile As String = Path.Combine(Path.GetDirectoryName(GetType(UIModel).Assembly.Location), "Resources", "Settings.xml")

    ''' <summary>
    ''' Gives every field of Settings a value that differs between the two calls.
    ''' </summary>
    Private Shared Sub SetAll(ByVal other As Boolean)
        ' Every field gets a different value in the two calls, so a field that failed to
        ' round-trip would show up in the joined string.
        UIModel.StartupWithWindows = other
        UIModel.ShowOnStartup = other
        UIModel.ShowBalloonTab = other
        UIModel.ShowKeyboard = other
        UIModel.ClickSoundEnabled = other
        UIModel.ClickSoundFile = If(other, "Other.wav", "Click.wav")
        UIModel.FitToScreen = other
        UIModel.TransparencyPercent = If(other, 40, 100)
        UIModel.KeyboardLocation = If(other, KeyboardLocation.Left, KeyboardLocation.Bottom)
        UIModel.RotateWithScreen = other
        UIModel.KeyboardMode = If(other, KeyboardMode.Symbol, KeyboardMode.Letter)
        UIModel.CurrentScreenIndex = If(other, 1, 0)
        UIModel.RepeatKeystroke = other
        UIModel.KeyPressInterval = If(other, 70, 50)
        UIModel.KeyDoubleClickInterval = If(other, 300, 200)
        UIModel.CurrencyChar = If(other, CurrencyChar.Yen, CurrencyChar.Pound)
        UIModel.ShowKeyboardShortcut = If(other, New ShortcutInfo(CType(75, ShortcutKey), ShortcutModifierKeys.Control Or ShortcutModifierKeys.Alt), New ShortcutInfo())
        ' The empty ShortcutInfo prints as "None", which Parse reads back as ShortcutKey.None.
        UIModel.ShowBalloonTabShortcut = If(other, New ShortcutInfo(), New ShortcutInfo(CType(112, ShortcutKey), ShortcutModifierKeys.None))
        UIModel.ThemeName = If(other, "Other", "Default")
    End Sub

    Private Shared Function AllValues() As String
        ' ShortcutInfo values join by their ToString text, so the comparison is of shortcut text,
        ' not object identity.
        Return String.Join("|", UIModel.StartupWithWindows, UIModel.ShowOnStartup, UIModel.ShowBalloonTab, _
            UIModel.ShowKeyboard, UIModel.ClickSoundEnabled, UIModel.ClickSoundFile, UIModel.FitToScreen, _
            UIModel.TransparencyPercent, UIModel.KeyboardLocation, UIModel.RotateWithScreen, UIModel.KeyboardMode, _
            UIModel.CurrentScreenIndex, UIModel.RepeatKeystroke, UIModel.KeyPressInterval, UIModel.KeyDoubleClickInterval, _
            UIModel.CurrencyChar, UIModel.ShowKeyboardShortcut, UIModel.ShowBalloonTabShortcut, UIModel.ThemeName)
    End Function

    <Fact>
    Public Sub EveryFieldRoundTripsThroughTheSettingsFile()
        SetAll(True)
        Dim saved As String = AllValues()
        UIModel.Instance.SaveSettings()
        ' Overwriting every field before loading means a match can only come from the file.
        SetAll(False)

        ' Besides reading the file, this raises StaticPropertyChanged with an empty name, which
        ' makes UIModel raise ThemeNameChanged.
        UIModel.Instance.LoadSettings()

        Assert.Equal(saved, AllValues())
        Assert.Contains("Alt, Control + K", saved)
        Assert.Equal(ShortcutKey.None, UIModel.ShowBalloonTabShortcut.Key)
        ' This puts the shared fields back to the False set for the other tests.
        SetAll(False)
    End Sub

    <Fact>
    Public Sub MissingFileKeepsTheValues()
        SetAll(True)
        Dim before As String = AllValues()
        ' File.Delete does not throw when the file is already gone.
        File.Delete(SettingsFile)

        UIModel.Instance.LoadSettings()

        Assert.Equal(before, AllValues())
        SetAll(False)
    End Sub

    <Fact>
    Public Sub SettingThemeNameRaisesThemeNameChanged()
        Dim raised As Integer = 0
        Dim handler As EventHandler = Sub(sender, e) raised += 1
        ' The handler is removed before the assert, so the counting lambda never stays attached to
        ' the shared Instance.
        AddHandler UIModel.Instance.ThemeNameChanged, handler

        UIModel.ThemeName = "Default"
        RemoveHandler UIModel.Instance.ThemeNameChanged, handler

        Assert.Equal(1, raised)
    End Sub

End Class
