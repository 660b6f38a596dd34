' Packs two bound values into one Tuple of Main and Boolean, so a single target receives both;
' converting back is not supported and returns Nothing.
Imports System.Windows.Data
Public Class PrintOptionsConverter
    Implements IMultiValueConverter
    Public Function Convert(ByVal values() As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As Globalization.CultureInfo) As Object Implements System.Windows.Data.IMultiValueConverter.Convert
        ' values(0) must be a Main or DirectCast throws, while values(1) goes through CBool, so
        ' the text "True" also converts.
        Return New Tuple(Of Main, Boolean)(DirectCast(values(0), Main), CBool(values(1)))
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetTypes() As Type, ByVal parameter As Object, ByVal culture As Globalization.CultureInfo) As Object() Implements System.Windows.Data.IMultiValueConverter.ConvertBack
        Return Nothing
    End Function
End Class
