' Shrinks a bound width by the amount given as the ConverterParameter; it is one-way only.
Imports System.Windows.Data

Public Class WidthValueConverter
    Implements IValueConverter
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert
        Dim ancho As Double = DirectCast(value, Double)
        ' Parsed with the current culture, e.g. width 300 and parameter "20" give 280.
        Dim delta As Double = Double.Parse(CStr(parameter))

        Return ancho - delta
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Nothing
    End Function
End Class
