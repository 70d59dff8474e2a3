Imports System.ComponentModel
Imports System.IO
Imports Osk.Core
Imports WindowsInput

''' <summary>
''' The program's model. It inherits every setting from Settings and keeps them in one file under
''' Resources beside Osk.exe, and it holds the keyboard's rules: the theme and layout shown, shift
''' and caps lock, and what a key press types. It touches no WPF type, so it runs without a screen.
''' </summary>
Public Class UIModel
    Inherits Settings

    Const SETTINGS_FILE As String = "Settings.xml"

    Private Shared ReadOnly mInstance As New UIModel()

    Public Shared ReadOnly Property Instance() As UIModel
        Get
            Return mInstance
        End Get
    End Property

    ''' <summary>
    ''' Raised when ThemeName is set, and after LoadSettings.
    ''' </summary>
    Public Event ThemeNameChanged As EventHandler

    Private Sub New()
        AddHandler StaticPropertyChanged, AddressOf Settings_StaticPropertyChanged
    End Sub

    Private Sub Settings_StaticPropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        If String.IsNullOrEmpty(e.PropertyName) OrElse e.PropertyName = "ThemeName" Then
            RaiseEvent ThemeNameChanged(Me, EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Reads the settings file, then tells every binding and listener that all values may have
    ''' changed.
    ''' </summary>
    Public Overloads Sub LoadSettings()
        LoadSettings(SETTINGS_FILE)
        OnStaticPropertyChanged(String.Empty)
    End Sub

    Public Overloads Sub SaveSettings()
        SaveSettings(SETTINGS_FILE)
    End Sub

    Private mTheme As ThemeMap
    Private mShift As Boolean = False
    Private mCapsLock As Boolean = False
    Private mLastKeyCode As OskKeyCode

    ''' <summary>
    ''' Resources\Themes\<ThemeName> beside Osk.exe.
    ''' </summary>
    Public Shared Function ThemeFolder() As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Resources", "Themes", ThemeName)
    End Function

    ''' <summary>
    ''' Reads Theme.xml from the theme's folder.
    ''' </summary>
    Public Sub LoadTheme()
        mTheme = New ThemeSerializer().Deserialize(File.ReadAllText(Path.Combine(ThemeFolder(), "Theme.xml")))
    End Sub

    ''' <summary>
    ''' The theme's layout whose LayoutMode is KeyboardMode's name.
    ''' </summary>
    Public Function CurrentLayout() As KeyboardMap
        Return mTheme.States.First(Function(layout) layout.LayoutMode = KeyboardMode.ToString())
    End Function

    ''' <summary>
    ''' True while shift (for the next key) or caps lock is on.
    ''' </summary>
    Public ReadOnly Property IsShifted() As Boolean
        Get
            Return mShift OrElse mCapsLock
        End Get
    End Property

    ''' <summary>
    ''' The keyboard's picture: the layout's NormalImageFile, or CapslockImageFile while shifted.
    ''' </summary>
    Public Function KeyboardImageFile() As String
        Dim layout As KeyboardMap = CurrentLayout()
        Return Path.Combine(ThemeFolder(), If(IsShifted, layout.CapslockImageFile, layout.NormalImageFile))
    End Function

    ''' <summary>
    ''' The picture a held key shows its region of: NormalPressedImageFile, or
    ''' CapslockPressedImageFile while shifted.
    ''' </summary>
    Public Function PressedImageFile() As String
        Dim layout As KeyboardMap = CurrentLayout()
        Return Path.Combine(ThemeFolder(), If(IsShifted, layout.CapslockPressedImageFile, layout.NormalPressedImageFile))
    End Function

    ''' <summary>
    ''' The shift keys are never sent; a click or double click on them changes the shift state.
    ''' </summary>
    Public Shared Function IsShiftKey(ByVal key As KeyMap) As Boolean
        Return key.NormalChar = "LeftShift" OrElse key.NormalChar = "RightShift"
    End Function

    ''' <summary>
    ''' A click on a shift key: the next key typed is shifted.
    ''' </summary>
    Public Sub ClickShift()
        mShift = True
    End Sub

    ''' <summary>
    ''' A double click on a shift key turns caps lock on or off.
    ''' </summary>
    Public Sub DoubleClickShift()
        mCapsLock = Not mCapsLock
    End Sub

    ''' <summary>
    ''' Types the key's label: NormalChar, or ShiftedChar while shifted. A KeyboardMode name switches
    ''' the layout instead, and Currency types the currency that CurrencyChar names. Typing ends a
    ''' one-key shift.
    ''' </summary>
    Public Sub PressKey(ByVal key As KeyMap)
        Dim label As String = If(IsShifted, key.ShiftedChar, key.NormalChar)
        mLastKeyCode = Nothing

        If System.Enum.IsDefined(GetType(KeyboardMode), label) Then
            KeyboardMode = CType(System.Enum.Parse(GetType(KeyboardMode), label), KeyboardMode)
            Return
        End If

        If label = "Currency" Then
            label = CurrencyChar.ToString()
        End If

        mLastKeyCode = KeyMapper.MapKey(label)
        mShift = False
        RepeatKey()
    End Sub

    ''' <summary>
    ''' Sends the keystroke of the last key typed again; nothing after a mode key.
    ''' </summary>
    Public Sub RepeatKey()
        If mLastKeyCode Is Nothing Then Return

        If mLastKeyCode.IsUnicodeKey Then
            InputSimulator.SimulateTextEntry(ChrW(mLastKeyCode.UnicodeKey))
        ElseIf mLastKeyCode.ModifierKey = VirtualKeyCode.NONAME Then
            InputSimulator.SimulateKeyPress(mLastKeyCode.Key)
        Else
            InputSimulator.SimulateModifiedKeyStroke(mLastKeyCode.ModifierKey, mLastKeyCode.Key)
        End If
    End Sub

    ''' <summary>
    ''' Resources\Audios\<ClickSoundFile> beside Osk.exe, or Nothing while ClickSoundEnabled is off.
    ''' </summary>
    Public Shared Function ClickSoundPath() As String
        If Not ClickSoundEnabled Then Return Nothing
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Resources", "Audios", ClickSoundFile)
    End Function

End Class
