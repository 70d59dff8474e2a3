' Converts in both directions between a monitor index and a Screen object, by position in
' Screen.AllScreens.
Imports System.Windows.Data
Imports System.Windows.Forms

Public Class ScreenIndexConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        Dim v = CInt(value)
        ' An index outside the AllScreens range makes ElementAt throw.
        Return Screen.AllScreens.ElementAt(v)
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Dim selectedScreen = CType(value, Screen)
        ' A Screen not found in the list gives -1, for example after a monitor is disconnected.
        Return Screen.AllScreens.ToList().IndexOf(selectedScreen)
    End Function
End Class
