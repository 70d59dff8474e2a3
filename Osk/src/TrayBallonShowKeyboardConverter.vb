' Picks the tray tab picture for the keyboard's shown state. True gives DownTab.png and false
' gives UpTab.png, from the current theme's folder under the application directory.
Imports System.Windows.Data
Imports System.Windows.Media


Public Class TrayBallonShowKeyboardConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        ' ThemeName is read only when the binding converts. A theme change alone does not refresh
        ' the image, which is why TrayWindow reloads it in its ThemeNameChanged handler.
        Dim path As String = If(CBool(value), String.Format("{0}\Resources\Themes\{1}\DownTab.png", AppDomain.CurrentDomain.BaseDirectory, UIModel.ThemeName), String.Format("{0}\Resources\Themes\{1}\UpTab.png", AppDomain.CurrentDomain.BaseDirectory, UIModel.ThemeName))
        ' ImageSourceConverter turns the file path string into an ImageSource that the Image
        ' control can use.
        Return New ImageSourceConverter().ConvertFromString(path)
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Return Nothing
    End Function
End Class
