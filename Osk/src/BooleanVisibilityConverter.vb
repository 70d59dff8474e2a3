' Converts a Boolean binding value to a WPF Visibility for one-way use.
Imports System.Windows.Data
Imports System.Windows

Public Class BooleanVisibilityConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        ' False maps to Hidden rather than Collapsed, so the element stays invisible but keeps its
        ' layout space.
        Return If(CBool(value), Visibility.Visible, Visibility.Hidden)
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        ' Nothing comes back, so values never flow back to the source.
        Return Nothing
    End Function
End Class
