' Turns a monitor's device name into a display name, taken from ScreenService. Use it one-way
' only.
Imports System.Windows.Data
Imports System.Windows.Forms

Public Class ScreenNameConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        Dim v = CStr(value)
        ' Single throws if no screen has this device name, for example after a monitor is removed.
        ' It also throws if more than one screen matches.
        Dim matchedScreen = Screen.AllScreens.Single(Function(s) s.DeviceName = v)
        Return ScreenService.GetScreenName(matchedScreen)
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Return Nothing
    End Function
End Class
