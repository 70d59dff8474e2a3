Imports System.Windows.Forms

''' <summary>
''' What the program needs to know about the attached monitors.
''' </summary>
Public Class ScreenService

    ''' <summary>
    ''' The name the monitor list shows, for example "DISPLAY1 (1920 x 1080) primary".
    ''' </summary>
    Public Shared Function GetScreenName(ByVal screen As Screen) As String
        Return String.Format("{0} ({1} x {2}){3}", screen.DeviceName.TrimStart("\"c, "."c), _
                             screen.Bounds.Width, screen.Bounds.Height, If(screen.Primary, " primary", String.Empty))
    End Function

    ''' <summary>
    ''' Where a window of the given size docks at the location's edge of the working area: centred
    ''' along that edge, then moved along it by offset.
    ''' </summary>
    Public Shared Function Dock(ByVal area As System.Drawing.Rectangle, ByVal location As KeyboardLocation, ByVal size As System.Drawing.Size, ByVal offset As Integer) As System.Drawing.Point
        Dim alongX As Integer = area.Left + (area.Width - size.Width) \ 2 + offset
        Dim alongY As Integer = area.Top + (area.Height - size.Height) \ 2 + offset
        Select Case location
            Case KeyboardLocation.Left
                Return New System.Drawing.Point(area.Left, alongY)
            Case KeyboardLocation.Top
                Return New System.Drawing.Point(alongX, area.Top)
            Case KeyboardLocation.Right
                Return New System.Drawing.Point(area.Right - size.Width, alongY)
            Case Else
                Return New System.Drawing.Point(alongX, area.Bottom - size.Height)
        End Select
    End Function

End Class
