' Runs the small tray tab window. Clicking its image toggles UIModel.ShowKeyboard, and the image
' follows that state through its binding. A theme change reloads the picture from the new theme
' folder. The window is made non-activating once its native handle exists, and Rotate lets callers
' turn the picture.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.ComponentModel
Imports Osk.Core

Partial Public Class TrayWindow
    Inherits System.Windows.Window

    Public Sub New()

        ' This call is required by the designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub
    Public Sub Rotate(ByVal angle As Double)
        ' The angle goes to the image's rotate transform, so only the picture turns, not the
        ' window frame.
        Me.imageRotateTransform.Angle = angle
    End Sub


    Private Sub imgSrc_Clicked(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles imgSrc.MouseLeftButtonDown
        UIModel.ShowKeyboard = Not UIModel.ShowKeyboard
    End Sub


    ''' <summary>
    ''' Builds the same DownTab or UpTab path as TrayBallonShowKeyboardConverter, so the picture
    ''' matches what the binding would show.
    ''' </summary>
    Private Sub UIModel_ThemeNameChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim path As String
        If UIModel.ShowKeyboard = True Then
            path = String.Format("{0}\Resources\Themes\{1}\DownTab.png", AppDomain.CurrentDomain.BaseDirectory, UIModel.ThemeName)
        Else
            path = String.Format("{0}\Resources\Themes\{1}\UpTab.png", AppDomain.CurrentDomain.BaseDirectory, UIModel.ThemeName)
        End If

        ' SetCurrentValue keeps imgSrc's binding to ShowKeyboard, so later clicks still turn the picture.
        Me.imgSrc.SetCurrentValue(Image.SourceProperty, New ImageSourceConverter().ConvertFromString(path))
    End Sub


    Private Sub TrayWindow_SourceInitialized(ByVal sender As Object, ByVal e As EventArgs) Handles Me.SourceInitialized
        ' SourceInitialized is the first WPF event at which the window has a native handle.
        MainWindow.SetNoActivate(Me)
    End Sub

    Private Sub TrayWindow_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles Me.Loaded
        ' The handler is attached in Loaded rather than the constructor, after the named image
        ' exists and has its binding.
        AddHandler UIModel.Instance.ThemeNameChanged, AddressOf UIModel_ThemeNameChanged

    End Sub
End Class
