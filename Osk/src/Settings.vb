' Holds the program's options as shared values with built-in defaults, and persists them as one
' XML file in a Resources folder beside the running assembly. LoadSettings overwrites the backing
' fields straight from that file, and SaveSettings writes every field back, so the two must agree
' on element names and value formats. Setters for values a window shows raise
' StaticPropertyChanged; the rest only store. Loading goes through no setter, so no change event
' fires until a caller raises one.
Imports System.IO
Imports System.Reflection
Imports System.Xml.Linq

Public Class Settings

    ''' <summary>
    ''' These are the XML element names, and LoadSettings reads each one back, so renaming one
    ''' breaks loading of existing files.
    ''' </summary>
    Const STARTUP_WITH_WINDOWS As String = "StartupWithWindows"
    Const SHOW_BALLOON_TAB As String = "ShowBalloonTab"
    Const SHOW_KEYBOARD As String = "ShowKeyboard"
    Const CLICK_SOUND_ENABLED As String = "ClickSoundEnabled"
    Const CLICK_SOUND_FILE As String = "ClickSoundFile"
    Const FIT_TO_SCREEN As String = "FitToScreen"
    Const SHOW_ON_STARTUP = "ShowOnStartup"
    Const TRANSPARENCY_PERCENT As String = "TransparencyPercent"
    Const ROTATE_WITH_SCREEN As String = "RotateWithScreen"
    Const KEYBOARD_LOCATION As String = "KeyboardLocation"
    Const KEYBOARD_MODE As String = "KeyboardMode"
    Const REPEAT_KEYSTROKE As String = "RepeatKeystroke"
    Const KEY_PRESS_INTERVAL As String = "KeyPressInterval"
    Const KEY_DOUBLE_CLICK_INTERVAL As String = "KeyDoubleClickInterval"
    Const CURRENCY_CHAR As String = "CurrencyChar"
    Const SHOW_KEYBOARD_SHORTCUT As String = "ShowKeyboardShortcut"
    ''' <summary>
    ''' ShowBalloonTabShortcut is stored under this ShowTabShortcut element, not under its own
    ''' property name.
    ''' </summary>
    Const SHOW_TAB_SHORTCUT As String = "ShowTabShortcut"
    Const CURRENT_SCREEN_INDEX As String = "CurrentScreenIndex"
    Const THEME_NAME As String = "ThemeName"

    ''' <summary>
    ''' These initializers are the values used when no settings file exists, because LoadSettings
    ''' then returns without touching them.
    ''' </summary>
    Private Shared mStartupWithWindows As Boolean = False
    Private Shared mShowOnStartup As Boolean = True
    Private Shared mShowBalloonTab As Boolean = True
    Private Shared mShowKeyboard As Boolean = True
    Private Shared mClickSoundEnabled As Boolean = True
    Private Shared mClickSoundFile As String = "Click.wav"
    Private Shared mFitToScreen As Boolean = True
    ''' <summary>
    ''' Neither the setter nor LoadSettings range-checks this, so any integer, negative or above
    ''' 100, is kept.
    ''' </summary>
    Private Shared mTransparencyPercent As Integer = 100
    Private Shared mKeyboardLocation As KeyboardLocation = KeyboardLocation.Bottom
    Private Shared mRotateWithScreen As Boolean = False
    Private Shared mKeyboardMode As KeyboardMode = KeyboardMode.Letter
    Private Shared mCurrentScreenIndex As Integer = 0
    Private Shared mRepeatKeystroke As Boolean = True
    ''' <summary>
    ''' The two intervals are stored as given; nothing here enforces a minimum or their relative
    ''' order.
    ''' </summary>
    Private Shared mKeyPressInterval As Integer = 50
    Private Shared mKeyDoubleClickInterval As Integer = 200
    Private Shared mCurrencyChar As CurrencyChar = CurrencyChar.Pound
    Private Shared mShowKeyboardShortcut As New ShortcutInfo
    Private Shared mShowBalloonTabShortcut As New ShortcutInfo
    Private Shared mThemeName As String = "Default"

    ''' <summary>
    ''' Raised with the property's name when a setter that a window shows or watches stores a value,
    ''' and by UIModel.LoadSettings with an empty name for all. WPF refreshes bindings to these
    ''' Shared properties through this event.
    ''' </summary>
    Public Shared Event StaticPropertyChanged As EventHandler(Of System.ComponentModel.PropertyChangedEventArgs)

    ''' <summary>
    ''' Passes Nothing as sender because the event belongs to the type, not an instance.
    ''' </summary>
    Protected Shared Sub OnStaticPropertyChanged(ByVal propertyName As String)
        RaiseEvent StaticPropertyChanged(Nothing, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' This setter and the others without OnStaticPropertyChanged only store, so a binding to them
    ''' is not refreshed when they change.
    ''' </summary>
    Shared Property StartupWithWindows() As Boolean
        Get
            Return mStartupWithWindows
        End Get
        Set(ByVal value As Boolean)
            mStartupWithWindows = value
        End Set
    End Property
    Shared Property ShowOnStartup() As Boolean
        Get
            Return mShowOnStartup
        End Get
        Set(ByVal value As Boolean)
            mShowOnStartup = value
        End Set
    End Property
    Shared Property ShowBalloonTab() As Boolean
        Get
            Return mShowBalloonTab
        End Get
        Set(ByVal value As Boolean)
            mShowBalloonTab = value
            ' The literal must equal the property name exactly, or WPF will not match it to a
            ' binding.
            OnStaticPropertyChanged("ShowBalloonTab")
        End Set
    End Property
    Shared Property ShowKeyboard() As Boolean
        Get
            Return mShowKeyboard
        End Get
        Set(ByVal value As Boolean)
            mShowKeyboard = value
            OnStaticPropertyChanged("ShowKeyboard")
        End Set
    End Property
    Public Shared Property ClickSoundEnabled() As Boolean
        Get
            Return mClickSoundEnabled
        End Get
        Set(ByVal value As Boolean)
            mClickSoundEnabled = value
        End Set
    End Property
    Public Shared Property ClickSoundFile() As String
        Get
            Return mClickSoundFile
        End Get
        Set(ByVal value As String)
            mClickSoundFile = value
        End Set
    End Property
    Public Shared Property FitToScreen() As Boolean
        Get
            Return mFitToScreen
        End Get
        Set(ByVal value As Boolean)
            mFitToScreen = value
        End Set
    End Property
    Public Shared Property TransparencyPercent() As Integer
        Get
            Return mTransparencyPercent
        End Get
        Set(ByVal value As Integer)
            mTransparencyPercent = value
        End Set
    End Property
    Shared Property KeyboardLocation() As KeyboardLocation
        Get
            Return mKeyboardLocation
        End Get
        Set(ByVal value As KeyboardLocation)
            mKeyboardLocation = value
            OnStaticPropertyChanged("KeyboardLocation")
        End Set
    End Property
    Shared Property RotateWithScreen() As Boolean
        Get
            Return mRotateWithScreen
        End Get
        Set(ByVal value As Boolean)
            mRotateWithScreen = value
        End Set
    End Property
    Shared Property KeyboardMode() As KeyboardMode
        Get
            Return mKeyboardMode
        End Get
        Set(ByVal value As KeyboardMode)
            mKeyboardMode = value
            OnStaticPropertyChanged("KeyboardMode")
        End Set
    End Property
    ''' <summary>
    ''' Not checked against the number of screens; any integer, including a negative one, is stored.
    ''' </summary>
    Shared Property CurrentScreenIndex() As Integer
        Get
            Return mCurrentScreenIndex
        End Get
        Set(ByVal value As Integer)
            mCurrentScreenIndex = value
            OnStaticPropertyChanged("CurrentScreenIndex")
        End Set
    End Property
    Shared Property RepeatKeystroke() As Boolean
        Get
            Return mRepeatKeystroke
        End Get
        Set(ByVal value As Boolean)
            mRepeatKeystroke = value
        End Set
    End Property
    Shared Property KeyPressInterval() As Integer
        Get
            Return mKeyPressInterval
        End Get
        Set(ByVal value As Integer)
            mKeyPressInterval = value
        End Set
    End Property
    Shared Property KeyDoubleClickInterval() As Integer
        Get
            Return mKeyDoubleClickInterval
        End Get
        Set(ByVal value As Integer)
            mKeyDoubleClickInterval = value
        End Set
    End Property
    Shared Property CurrencyChar() As CurrencyChar
        Get
            Return mCurrencyChar
        End Get
        Set(ByVal value As CurrencyChar)
            mCurrencyChar = value
        End Set
    End Property
    ''' <summary>
    ''' Only assigning a new value through this setter raises StaticPropertyChanged; altering the
    ''' object obtained from the getter bypasses it.
    ''' </summary>
    Shared Property ShowKeyboardShortcut() As ShortcutInfo
        Get
            Return mShowKeyboardShortcut
        End Get
        Set(ByVal value As ShortcutInfo)
            mShowKeyboardShortcut = value
            OnStaticPropertyChanged("ShowKeyboardShortcut")
        End Set
    End Property
    Shared Property ShowBalloonTabShortcut() As ShortcutInfo
        Get
            Return mShowBalloonTabShortcut
        End Get
        Set(ByVal value As ShortcutInfo)
            mShowBalloonTabShortcut = value
            OnStaticPropertyChanged("ShowBalloonTabShortcut")
        End Set
    End Property
    Shared Property ThemeName() As String
        Get
            Return mThemeName
        End Get
        Set(ByVal value As String)
            mThemeName = value
            OnStaticPropertyChanged("ThemeName")
        End Set
    End Property

    ''' <summary>
    ''' Reads fileName from the Resources folder beside the executing assembly; for example, a.xml
    ''' with the assembly in folder X resolves to X\Resources\a.xml. Every element must be present:
    ''' Element returns Nothing for a missing one and reading its Value throws, leaving the fields
    ''' assigned before it already changed.
    ''' </summary>
    Public Shared Sub LoadSettings(ByVal fileName As String)

        ' Location gives the assembly's own path, so the folder does not depend on the current
        ' working directory.
        Dim executingAssembly As String = Assembly.GetExecutingAssembly().Location
        Dim appPath As String = Path.GetDirectoryName(executingAssembly)

        Dim resourcesPath As String = Path.Combine(appPath, "Resources")
        Dim filePath As String = Path.Combine(resourcesPath, fileName)

        ' A missing file is not an error: the current values, usually the defaults, stay in place.
        If Not File.Exists(filePath) Then Return

        ' Malformed XML makes Load throw before any field changes.
        Dim xmlDoc As XDocument = XDocument.Load(filePath)
        ' The root element must be named Settings; otherwise this is Nothing and the next line
        ' throws.
        Dim settings As XElement = xmlDoc.Element("Settings")

        ' Assigns backing fields directly, bypassing the setters, so no StaticPropertyChanged
        ' fires during loading. Boolean.Parse ignores case, so the "true" or "false" that
        ' SaveSettings writes parses back; any other text throws FormatException.
        mStartupWithWindows = Boolean.Parse(settings.Element(STARTUP_WITH_WINDOWS).Value)
        mShowOnStartup = Boolean.Parse(settings.Element(SHOW_ON_STARTUP).Value)
        mShowBalloonTab = Boolean.Parse(settings.Element(SHOW_BALLOON_TAB).Value)
        mShowKeyboard = Boolean.Parse(settings.Element(SHOW_KEYBOARD).Value)
        mClickSoundEnabled = Boolean.Parse(settings.Element(CLICK_SOUND_ENABLED).Value)
        mClickSoundFile = settings.Element(CLICK_SOUND_FILE).Value
        mFitToScreen = Boolean.Parse(settings.Element(FIT_TO_SCREEN).Value)
        ' Integer.Parse throws on empty or non-numeric text and on values outside the Integer
        ' range.
        mTransparencyPercent = Integer.Parse(settings.Element(TRANSPARENCY_PERCENT).Value)
        ' Enum.Parse matches the name SaveSettings wrote, such as "Bottom", but also accepts a
        ' numeric string such as "9" even when no member has that value. The returned Object is
        ' converted to the field type implicitly.
        mKeyboardLocation = System.Enum.Parse(GetType(KeyboardLocation), settings.Element(KEYBOARD_LOCATION).Value)
        mRotateWithScreen = Boolean.Parse(settings.Element(ROTATE_WITH_SCREEN).Value)
        mKeyboardMode = System.Enum.Parse(GetType(KeyboardMode), settings.Element(KEYBOARD_MODE).Value)
        mRepeatKeystroke = Boolean.Parse(settings.Element(REPEAT_KEYSTROKE).Value)
        mKeyPressInterval = Integer.Parse(settings.Element(KEY_PRESS_INTERVAL).Value)
        mCurrentScreenIndex = Integer.Parse(settings.Element(CURRENT_SCREEN_INDEX).Value)
        mKeyDoubleClickInterval = Integer.Parse(settings.Element(KEY_DOUBLE_CLICK_INTERVAL).Value)
        mCurrencyChar = System.Enum.Parse(GetType(CurrencyChar), settings.Element(CURRENCY_CHAR).Value)
        ' ShortcutInfo.Parse must accept the text SaveSettings produces from the object's string
        ' conversion, or the shortcut will not round-trip.
        mShowKeyboardShortcut = ShortcutInfo.Parse(settings.Element(SHOW_KEYBOARD_SHORTCUT).Value)
        mShowBalloonTabShortcut = ShortcutInfo.Parse(settings.Element(SHOW_TAB_SHORTCUT).Value)

        ' Each element is looked up by name, so the order SaveSettings writes them in, which
        ' differs from this order, does not matter.
        mThemeName = settings.Element(THEME_NAME).Value

    End Sub
    ''' <summary>
    ''' Writes every field to the same Resources path LoadSettings reads, replacing the whole file
    ''' each time.
    ''' </summary>
    Public Shared Sub SaveSettings(ByVal fileName As String)

        Dim executingAssembly As String = Assembly.GetExecutingAssembly().Location
        Dim appPath As String = Path.GetDirectoryName(executingAssembly)

        Dim resourcesPath As String = System.IO.Path.Combine(appPath, "Resources")
        Dim filePath As String = Path.Combine(resourcesPath, fileName)

        ' Save cannot create missing folders, so the Resources directory is made first.
        If Not System.IO.Directory.Exists(resourcesPath) Then
            System.IO.Directory.CreateDirectory(resourcesPath)
        End If

        If Not System.IO.File.Exists(filePath) Then
            ' Closing at once releases the handle so Save can reopen the same path.
            Dim fileStream As FileStream = System.IO.File.Create(filePath)
            fileStream.Close()
        End If

        ' The declaration marks the file as UTF-8 and standalone.
        Dim xmlDoc As New XDocument(New XDeclaration("1.0", "utf-8", "yes"))
        Dim settings As New XElement("Settings")
        ' XElement converts each value to text: Booleans become "true" or "false", integers plain
        ' digits, enums their member name, and ShortcutInfo its string conversion, which are the
        ' forms LoadSettings parses.
        settings.Add(New XElement(STARTUP_WITH_WINDOWS, mStartupWithWindows), _
                      New XElement(SHOW_ON_STARTUP, mShowOnStartup), _
                        New XElement(SHOW_BALLOON_TAB, mShowBalloonTab), _
                        New XElement(SHOW_KEYBOARD, mShowKeyboard), _
                        New XElement(CLICK_SOUND_ENABLED, mClickSoundEnabled), _
                        New XElement(CLICK_SOUND_FILE, mClickSoundFile), _
                        New XElement(FIT_TO_SCREEN, mFitToScreen), _
                     New XElement(TRANSPARENCY_PERCENT, mTransparencyPercent), _
                     New XElement(KEYBOARD_LOCATION, mKeyboardLocation), _
                     New XElement(ROTATE_WITH_SCREEN, mRotateWithScreen), _
                     New XElement(KEYBOARD_MODE, mKeyboardMode), _
                     New XElement(CURRENT_SCREEN_INDEX, mCurrentScreenIndex), _
                     New XElement(REPEAT_KEYSTROKE, mRepeatKeystroke), _
                     New XElement(KEY_PRESS_INTERVAL, mKeyPressInterval), _
                     New XElement(KEY_DOUBLE_CLICK_INTERVAL, mKeyDoubleClickInterval), _
                     New XElement(CURRENCY_CHAR, mCurrencyChar), _
                     New XElement(THEME_NAME, mThemeName), _
                     New XElement(SHOW_KEYBOARD_SHORTCUT, mShowKeyboardShortcut), _
                     New XElement(SHOW_TAB_SHORTCUT, mShowBalloonTabShortcut))


        xmlDoc.Add(settings)
        ' Save overwrites the file created or left above, so no old content survives.
        xmlDoc.Save(filePath)

    End Sub


End Class
