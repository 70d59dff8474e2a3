Imports System.ComponentModel

''' <summary>
''' The program's model. It inherits every setting from Settings and keeps them in one file under
''' Resources beside Osk.exe. It touches no WPF type, so it runs without a screen.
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

End Class
