' Turns left-button releases on the bound element into MouseClicked or MouseDoubleClicked events
' by counting releases within one timer window. The first release starts a DispatcherTimer. Each
' further release before the timer ticks only adds to the count. The tick reports the count and
' stops the timer. Presses are marked handled and re-raised at once as MouseDown, with mTarget as
' the sender.
Imports System.Windows.Input
Imports System.Windows.Threading

Public Class MouseDoubleClickExtender
    Inherits ExtenderBase

    Private mTimer As DispatcherTimer
    ''' <summary>
    ''' Counts the releases seen since the current window opened; it is set back to zero on each
    ''' tick.
    ''' </summary>
    Private mMouseUpCounter As Long = 0
    Private mDevice As MouseDevice
    Private mInterval As Integer

    Protected Overrides Sub OnBindTarget(ByVal target As System.Windows.UIElement)
        AddHandler target.MouseLeftButtonDown, AddressOf target_MouseDown
        AddHandler target.MouseLeftButtonUp, AddressOf target_MouseUp
    End Sub

    Protected Overrides Sub OnUnbindTarget(ByVal target As System.Windows.UIElement)
        RemoveHandler target.MouseLeftButtonDown, AddressOf target_MouseDown
        RemoveHandler target.MouseLeftButtonUp, AddressOf target_MouseUp
    End Sub

    Public Property Interval() As Integer
        Get
            Return mInterval
        End Get
        Set(ByVal value As Integer)
            ' The setter also updates a timer that already exists; otherwise the value is applied
            ' when the first release creates the timer.
            mInterval = value

            If mTimer IsNot Nothing Then
                mTimer.Interval = TimeSpan.FromMilliseconds(mInterval)
            End If
        End Set
    End Property

    Public Event MouseDown As MouseButtonEventHandler
    Public Event MouseClicked As MouseButtonEventHandler
    Public Event MouseDoubleClicked As MouseButtonEventHandler

    Private Sub target_MouseDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        e.Handled = True

        RaiseEvent MouseDown(mTarget, e)
    End Sub

    Private Sub target_MouseUp(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        Threading.Interlocked.Increment(mMouseUpCounter)

        If mTimer Is Nothing Then
            mTimer = New DispatcherTimer()
            mTimer.Interval = TimeSpan.FromMilliseconds(mInterval)
            AddHandler mTimer.Tick, AddressOf mTimer_Tick
        End If

        ' Only a release that finds the timer idle opens a window and keeps its device for the new
        ' event args; later releases just add to the count.
        If Not mTimer.IsEnabled Then
            mDevice = e.MouseDevice
            mTimer.Start()
        End If
    End Sub

    Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)
        Dim count As Long = Threading.Interlocked.Read(mMouseUpCounter)
        mMouseUpCounter = 0

        Dim evtArgs As MouseButtonEventArgs

        ' With Interval 300, releases at 0 and 200 ms give a count of 2 at the 300 ms tick, so a
        ' double click is raised; three or more releases raise nothing.
        If count = 0 Then
            ' Nothing to do.
        ElseIf count = 1 Then
            evtArgs = New MouseButtonEventArgs(mDevice, 0, MouseButton.Left)
            RaiseEvent MouseClicked(mTarget, evtArgs)
        ElseIf count = 2 Then
            evtArgs = New MouseButtonEventArgs(mDevice, 0, MouseButton.Left)
            RaiseEvent MouseDoubleClicked(mTarget, evtArgs)
        End If

        ' Stopping after one tick means each window reports only once, and the next release starts
        ' a new window.
        mTimer.Stop()
    End Sub
End Class
