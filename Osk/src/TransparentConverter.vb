Imports System.Windows.Data

Public Class TransparentConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        ' CInt rounds a fractional input half to even before the division, so 74.5 becomes 74 and
        ' gives 0.74.
        Dim v = CInt(value)
        ' Turns a 0–100 percentage into a fraction, e.g. 75 gives 0.75. Values are not clamped.
        Return v / 100.0
    End Function

    ''' <summary>
    ''' No inverse is computed, so the fraction is never turned back into a percentage.
    ''' </summary>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Return Nothing
    End Function
End Class
