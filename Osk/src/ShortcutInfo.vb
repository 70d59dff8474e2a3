Imports System.Windows.Forms

''' <summary>
''' A global shortcut: a key with the modifiers held with it. New() is no shortcut.
''' </summary>
Public Class ShortcutInfo

    Private mKey As ShortcutKey
    Private mModifiers As ShortcutModifierKeys

    Public Sub New()
    End Sub

    Public Sub New(ByVal key As ShortcutKey, ByVal modifiers As ShortcutModifierKeys)
        mKey = key
        mModifiers = modifiers
    End Sub

    Public ReadOnly Property Key() As ShortcutKey
        Get
            Return mKey
        End Get
    End Property

    Public ReadOnly Property Modifiers() As ShortcutModifierKeys
        Get
            Return mModifiers
        End Get
    End Property

    ''' <summary>
    ''' "Alt, Control + K" with modifiers, "K" without, and "None" for no shortcut. Parse reads each
    ''' back.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim keyName As String = CType(mKey, Keys).ToString()
        If mModifiers = ShortcutModifierKeys.None Then Return keyName
        Return String.Format("{0} + {1}", mModifiers, keyName)
    End Function

    ''' <summary>
    ''' Reads the text that ToString writes. Text that is not of that form throws from Enum.Parse.
    ''' </summary>
    Public Shared Function Parse(ByVal text As String) As ShortcutInfo
        Dim parts() As String = text.Split(New String() {" + "}, StringSplitOptions.None)
        Dim key As ShortcutKey = CType(System.Enum.Parse(GetType(Keys), parts(parts.Length - 1)), ShortcutKey)
        Dim modifiers As ShortcutModifierKeys = ShortcutModifierKeys.None
        If parts.Length = 2 Then
            modifiers = CType(System.Enum.Parse(GetType(ShortcutModifierKeys), parts(0)), ShortcutModifierKeys)
        End If
        Return New ShortcutInfo(key, modifiers)
    End Function

End Class
