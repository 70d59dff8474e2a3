Imports System.ComponentModel
Imports System.Media
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Interop
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports Osk.Core

''' <summary>
''' The on-screen keyboard. It lays out one KeyboardControl per key of UIModel's current layout and
''' forwards every press to UIModel, which holds the keyboard's rules.
''' </summary>
Partial Public Class MainWindow
    Inherits System.Windows.Window

    Const GWL_EXSTYLE As Integer = -20
    Const WS_EX_NOACTIVATE As Integer = &H8000000

    <DllImport("user32.dll")> _
    Private Shared Function GetWindowLong(ByVal hWnd As IntPtr, ByVal nIndex As Integer) As Integer
    End Function

    <DllImport("user32.dll")> _
    Private Shared Function SetWindowLong(ByVal hWnd As IntPtr, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
    End Function

    Private mTrayWindow As TrayWindow
    Private mSettingWindow As SettingWindow

    Public Sub New()
        InitializeComponent()

        mTrayWindow = New TrayWindow()
        AddHandler mTrayWindow.SizeChanged, AddressOf MainWindow_SizeChanged
        AddHandler UIModel.Instance.ThemeNameChanged, AddressOf UIModel_ThemeNameChanged
        AddHandler Settings.StaticPropertyChanged, AddressOf Settings_StaticPropertyChanged
        UIModel.Instance.LoadTheme()
        ShowLayout()

        ShortcutService.Start(Me)
    End Sub

    ''' <summary>
    ''' Keeps the window from being activated by a click, so keystrokes reach the window being typed
    ''' into.
    ''' </summary>
    Friend Shared Sub SetNoActivate(ByVal window As Window)
        Dim handle As IntPtr = New WindowInteropHelper(window).Handle
        SetWindowLong(handle, GWL_EXSTYLE, GetWindowLong(handle, GWL_EXSTYLE) Or WS_EX_NOACTIVATE)
    End Sub

    Private Sub MainWindow_SourceInitialized(ByVal sender As Object, ByVal e As EventArgs) Handles Me.SourceInitialized
        SetNoActivate(Me)
    End Sub

    Private Sub MainWindow_SizeChanged(ByVal sender As Object, ByVal e As SizeChangedEventArgs) Handles Me.SizeChanged
        DockWindows()
    End Sub

    Private Sub UIModel_ThemeNameChanged(ByVal sender As Object, ByVal e As EventArgs)
        UIModel.Instance.LoadTheme()
        ShowLayout()
        DockWindows()
    End Sub

    Private Sub Settings_StaticPropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        Select Case e.PropertyName
            Case "KeyboardMode"
                ShowLayout()
            Case "KeyboardLocation", "CurrentScreenIndex"
                DockWindows()
        End Select
    End Sub

    ''' <summary>
    ''' Docks the keyboard at the KeyboardLocation edge of the chosen monitor's working area, and the
    ''' tab beside it on the same edge, its picture turned to face away from that edge.
    ''' </summary>
    Private Sub DockWindows()
        DockWindow(Me, 0)

        Dim location As KeyboardLocation = UIModel.KeyboardLocation
        If location = KeyboardLocation.Top OrElse location = KeyboardLocation.Bottom Then
            DockWindow(mTrayWindow, (Me.ActualWidth + mTrayWindow.ActualWidth) / 2)
        Else
            DockWindow(mTrayWindow, (Me.ActualHeight + mTrayWindow.ActualHeight) / 2)
        End If

        ' Left, Top, Right, Bottom
        Dim angles() As Double = {90, 180, 270, 0}
        mTrayWindow.Rotate(angles(location))
    End Sub

    ''' <summary>
    ''' Moves the window to the KeyboardLocation edge of Screen.AllScreens(CurrentScreenIndex),
    ''' moved along that edge by offset; the screen's pixels are turned into WPF units.
    ''' </summary>
    Private Shared Sub DockWindow(ByVal window As Window, ByVal offset As Double)
        Dim source As PresentationSource = PresentationSource.FromVisual(window)
        If source Is Nothing Then Return

        Dim toDevice As Matrix = source.CompositionTarget.TransformToDevice
        Dim area As System.Drawing.Rectangle = System.Windows.Forms.Screen.AllScreens(UIModel.CurrentScreenIndex).WorkingArea
        Dim size As New System.Drawing.Size(CInt(window.ActualWidth * toDevice.M11), CInt(window.ActualHeight * toDevice.M22))
        Dim position As System.Drawing.Point = ScreenService.Dock(area, UIModel.KeyboardLocation, size, CInt(offset * toDevice.M11))
        window.Left = position.X / toDevice.M11
        window.Top = position.Y / toDevice.M22
    End Sub

    ''' <summary>
    ''' One KeyboardControl per key of the current layout: the shift keys take clicks and double
    ''' clicks, every other key is typed on press and repeated while held.
    ''' </summary>
    Private Sub ShowLayout()
        Me.keyCanvas.Children.Clear()

        For Each key As KeyMap In UIModel.Instance.CurrentLayout().Keys
            Dim control As New KeyboardControl()
            control.Tag = key
            control.Width = key.Width
            control.Height = key.Height
            Canvas.SetLeft(control, key.Left)
            Canvas.SetTop(control, key.Top)

            If UIModel.IsShiftKey(key) Then
                Dim extender As New MouseDoubleClickExtender()
                extender.Interval = UIModel.KeyDoubleClickInterval
                AddHandler extender.MouseClicked, AddressOf ShiftKey_MouseClicked
                AddHandler extender.MouseDoubleClicked, AddressOf ShiftKey_MouseDoubleClicked
                control.Extender = extender
            Else
                Dim extender As New MouseRepeatExtender()
                extender.Interval = UIModel.KeyPressInterval
                extender.PressSupported = UIModel.RepeatKeystroke
                AddHandler extender.MouseDown, AddressOf Key_MouseDown
                AddHandler extender.MousePressed, AddressOf Key_MousePressed
                AddHandler extender.MouseUp, AddressOf Key_MouseUp
                control.Extender = extender
            End If

            Me.keyCanvas.Children.Add(control)
        Next

        ShowKeyboardPicture()
    End Sub

    ''' <summary>
    ''' The layout's picture, or its caps-lock picture while shift or caps lock is on.
    ''' </summary>
    Private Sub ShowKeyboardPicture()
        Me.imgKeyboard.Source = New BitmapImage(New Uri(UIModel.Instance.KeyboardImageFile()))
    End Sub

    Private Sub PlayClickSound()
        Dim soundFile As String = UIModel.ClickSoundPath()
        If soundFile IsNot Nothing Then
            Dim player As New SoundPlayer(soundFile)
            player.Play()
        End If
    End Sub

    Private Sub Key_MouseDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        Dim control As KeyboardControl = CType(sender, KeyboardControl)
        Dim key As KeyMap = CType(control.Tag, KeyMap)

        ' The held key shows its own region of the pressed picture.
        control.CustomImage = New CroppedBitmap(New BitmapImage(New Uri(UIModel.Instance.PressedImageFile())), _
                                                New Int32Rect(key.Left, key.Top, key.Width, key.Height))
        PlayClickSound()
        UIModel.Instance.PressKey(key)
        ShowKeyboardPicture()
    End Sub

    Private Sub Key_MousePressed(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        PlayClickSound()
        UIModel.Instance.RepeatKey()
    End Sub

    Private Sub Key_MouseUp(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        CType(sender, KeyboardControl).CustomImage = Nothing
    End Sub

    Private Sub ShiftKey_MouseClicked(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        UIModel.Instance.ClickShift()
        ShowKeyboardPicture()
    End Sub

    Private Sub ShiftKey_MouseDoubleClicked(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        UIModel.Instance.DoubleClickShift()
        ShowKeyboardPicture()
    End Sub

    ''' <summary>
    ''' The global shortcuts stay off while the settings window is open; its OnClosing turns them
    ''' back on.
    ''' </summary>
    Private Sub mnuSettings_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles mnuSettings.Click
        If mSettingWindow Is Nothing Then
            mSettingWindow = New SettingWindow()
        End If
        ShortcutService.Enabled = False
        mSettingWindow.Show()
    End Sub

    ''' <summary>
    ''' Shutting down runs Application.OnExit, which saves the settings.
    ''' </summary>
    Private Sub mnuExit_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles mnuExit.Click
        System.Windows.Application.Current.Shutdown()
    End Sub

End Class
