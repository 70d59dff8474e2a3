' Makes a held left button repeat: a press raises MouseDown at once and starts a DispatcherTimer.
' The timer's first tick is only a delay, and each later tick raises MousePressed until the button
' is released. A release, or the mouse leaving the element, goes through HandleMouseUp, which
' stops the timer, raises MouseUp and resets the state. With PressSupported off, down and up
' events are simply re-raised and no timer runs.
Imports System.Windows.Input
Imports System.Windows.Threading

Public Class MouseRepeatExtender
    Inherits ExtenderBase

    Private mClickCount As Integer = 0
    ''' <summary>
    ''' Set by a press while repeating is on, so that only a release that follows such a press stops
    ''' the timer and raises MouseUp.
    ''' </summary>
    Private mClicked As Boolean = False
    Private mTimer As DispatcherTimer
    Private mDevice As MouseDevice
    Private mInterval As Integer

    Protected Overrides Sub OnBindTarget(ByVal target As System.Windows.UIElement)
        AddHandler target.MouseLeftButtonDown, AddressOf target_MouseDown
        AddHandler target.MouseLeftButtonUp, AddressOf target_MouseUp
        AddHandler target.MouseLeave, AddressOf target_MouseLeave
    End Sub

    Protected Overrides Sub OnUnbindTarget(ByVal target As System.Windows.UIElement)
        RemoveHandler target.MouseLeftButtonDown, AddressOf target_MouseDown
        RemoveHandler target.MouseLeftButtonUp, AddressOf target_MouseUp
        RemoveHandler target.MouseLeave, AddressOf target_MouseLeave
    End Sub

    Public Property Interval() As Integer
        Get
            Return mInterval
        End Get
        Set(ByVal value As Integer)
            mInterval = value

            If mTimer IsNot Nothing Then
                mTimer.Interval = TimeSpan.FromMilliseconds(mInterval)
            End If
        End Set
    End Property

    Public Event MouseDown As MouseButtonEventHandler
    Public Event MouseUp As MouseButtonEventHandler
    Public Event MousePressed As MouseButtonEventHandler

    Private mPressSupported As Boolean = True
    Public Property PressSupported() As Boolean
        Get
            Return mPressSupported
        End Get
        Set(ByVal value As Boolean)
            mPressSupported = value
        End Set
    End Property

    Private Sub target_MouseDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        e.Handled = True

        If Not mPressSupported Then
            RaiseEvent MouseDown(mTarget, e)
        Else

            mClicked = True
            RaiseEvent MouseDown(mTarget, e)

            If mTimer Is Nothing Then
                mTimer = New DispatcherTimer()
                mTimer.Interval = TimeSpan.FromMilliseconds(mInterval)
                AddHandler mTimer.Tick, AddressOf mTimer_Tick
            End If

            ' A press while the timer is still running leaves it running and keeps the device from
            ' the earlier press.
            If Not mTimer.IsEnabled Then
                mDevice = e.Device
                mTimer.Start()
            End If
        End If
    End Sub

    Private Sub target_MouseUp(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        HandleMouseUp(e)
    End Sub

    Private Sub target_MouseLeave(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' Leaving the element counts as a release, using new left-button event args with a
        ' timestamp of 0.
        Dim evtArgs As New MouseButtonEventArgs(e.Device, 0, MouseButton.Left)
        HandleMouseUp(evtArgs)
    End Sub

    Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)
        ' With Interval 100 and the button held for 350 ms, the tick at 100 ms only sets the count
        ' to 1, and the ticks at 200 and 300 ms each raise MousePressed.
        If mClickCount = 0 Then
            mClickCount += 1
        Else
            ' Not the first click, now it's press looks better then click.
            Dim evtArgs As New MouseButtonEventArgs(mDevice, 0, MouseButton.Left)
            RaiseEvent MousePressed(mTarget, evtArgs)
        End If
    End Sub

    Private Sub HandleMouseUp(ByVal e As MouseButtonEventArgs)
        ' Without repeat support, every release or leave raises MouseUp, even when no press came
        ' before it.
        If Not mPressSupported Then
            RaiseEvent MouseUp(mTarget, e)
        Else
            If mClicked Then
                If mTimer IsNot Nothing Then
                    mTimer.Stop()
                End If

                RaiseEvent MouseUp(mTarget, e)

                ' Resetting the count makes the next press wait one extra interval again before it
                ' starts repeating.
                mClickCount = 0
                mClicked = False
            End If
        End If
    End Sub

End Class
