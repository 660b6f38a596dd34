Imports System.Windows.Data
Imports Lorvivex.DigiIdentidad.Core

''' <summary>
''' The document editor's type list shows each ntnTipoDocumento with the image the ribbon's
''' document-type buttons use (keys of ResourcesImagenes.xaml); a type without one shows none.
''' </summary>
Public Class TipoDocumentoAConoConverter
    Implements IValueConverter

    Private Shared ReadOnly ClavesImagen As New Dictionary(Of ntnTipoDocumento, String) From {
        {ntnTipoDocumento.Desconocido, "Automatico_32x32"},
        {ntnTipoDocumento.DNI, "DniObverso_32x32"},
        {ntnTipoDocumento.eDNI, "eDNI_32x32"},
        {ntnTipoDocumento.eDNI30, "eDNI_32x32"},
        {ntnTipoDocumento.DNIAntiguo, "Dni_32x32"},
        {ntnTipoDocumento.Pasaporte, "Pasaporte_32x32"},
        {ntnTipoDocumento.PermisoResidencia, "POwnTheStreet_32x32"},
        {ntnTipoDocumento.NIE, "NIe_32x32"},
        {ntnTipoDocumento.NIEAntiguo, "NIe_32x32"},
        {ntnTipoDocumento.PermisoConducir, "directions_32x32"},
        {ntnTipoDocumento.Extranjero, "global_32x32"},
        {ntnTipoDocumento.Cheque, "TipoDocumento_Cheque_32x32"}}

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert
        If TypeOf value Is ntnTipoDocumento AndAlso ClavesImagen.ContainsKey(CType(value, ntnTipoDocumento)) Then
            Return Application.Current.TryFindResource(ClavesImagen(CType(value, ntnTipoDocumento)))
        End If
        Return Nothing
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Binding.DoNothing
    End Function
End Class
