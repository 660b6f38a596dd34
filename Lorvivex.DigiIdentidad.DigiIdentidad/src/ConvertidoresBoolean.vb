' Two WPF converters with the same logic for radio-style bindings. Convert reports whether the
' bound value equals the ConverterParameter, and ConvertBack writes the parameter back only when
' checked.
Imports System.Windows.Data

Public Class AutoProcesadoConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.Convert
        ' value must not be Nothing, because Equals is called on it.
        Return value.Equals(parameter)
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        ' When unchecked, Binding.DoNothing leaves the source unchanged, so only the newly checked
        ' option updates it.
        Return IIf(value.Equals(True), parameter, Binding.DoNothing)
    End Function

End Class


Public Class DuplicadosConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.Convert
        Return value.Equals(parameter)
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return IIf(value.Equals(True), parameter, Binding.DoNothing)
    End Function

End Class
