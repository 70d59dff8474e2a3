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

End Class
