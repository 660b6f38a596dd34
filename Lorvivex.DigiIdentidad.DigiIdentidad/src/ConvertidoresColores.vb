' Converts between a Color value and a SolidColorBrush for bindings, and parses color text back
' into a Color.
Imports System.Windows.Data
Imports System.Windows.Media

''' <summary>
''' Para asignar colores a los elementos
''' </summary>
Public Class ConvertidoresColores
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        ' The bound value must be a boxed Color, or the cast throws.
        Dim color As Color = CType(value, Color)

        Return New SolidColorBrush(color)
    End Function

    Public Function ConvertBack(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Dim cadenaColor As Object
        ' Accepts any text ColorConverter understands, such as named colors or #AARRGGBB.
        cadenaColor = ColorConverter.ConvertFromString(value.ToString())

        Return CType(cadenaColor, Color)
    End Function
End Class
