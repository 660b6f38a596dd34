' Gives ucSeparadorHorizontal a Texto dependency property. Its default is a localized resource
' string, read once when the shared field is initialized, and each instance can override it by
' setting Texto.
Imports System.Windows

Public Class ucSeparadorHorizontal

    Public Shared TextoProperty As DependencyProperty = DependencyProperty.Register("Texto", GetType(String), GetType(ucSeparadorHorizontal), New PropertyMetadata(Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(Lorvivex.DigiIdentidad.Localization.ResourceKeys.ntnSeparator_TextoProperty_Texto)))
    Public Property Texto As String
        Get
            Return DirectCast(GetValue(TextoProperty), String)
        End Get
        Set(ByVal value As String)
            SetValue(TextoProperty, value)
        End Set
    End Property

End Class
