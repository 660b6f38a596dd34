Imports System.ComponentModel
Imports System.Reflection
Imports Lorvivex.DigiIdentidad.Core

Namespace Global.Lorvivex.DigiIdentidad.LOPD

    ''' <summary>
    ''' Adds the document's fields as template placeholders: each text, number, yes/no or list value
    ''' of IntnDocumentoIdentidad under its member name in capitals between ###, for example
    ''' ###NUMERODOCUMENTO###, ###NOMBREPROPIO###, ###NACION###. A list value is written with its
    ''' description (ntnSexo.Femenino as "Femenino"); a field never read is written as empty text.
    ''' </summary>
    Public NotInheritable Class ParseIntnDocumentoIdentidad

        Private Sub New()
        End Sub

        Public Shared Sub ParseToValueDictionary(ByVal documento As IntnDocumentoIdentidad, ByVal valores As Dictionary(Of String, String))
            For Each propiedad As PropertyInfo In GetType(IntnDocumentoIdentidad).GetProperties()
                Dim tipo As Type = propiedad.PropertyType
                If tipo Is GetType(String) OrElse tipo.IsPrimitive OrElse tipo.IsEnum Then
                    Dim valor As Object = propiedad.GetValue(documento, Nothing)
                    ParseCustomValue.ParseToValueDictionary("###" & propiedad.Name.ToUpperInvariant() & "###", Texto(valor), valores)
                End If
            Next
        End Sub

        Private Shared Function Texto(ByVal valor As Object) As String
            If valor Is Nothing Then Return String.Empty
            If valor.GetType().IsEnum Then
                Dim campo As FieldInfo = valor.GetType().GetField(valor.ToString())
                Dim descripcion = If(campo Is Nothing, Nothing, CType(Attribute.GetCustomAttribute(campo, GetType(DescriptionAttribute)), DescriptionAttribute))
                If descripcion IsNot Nothing Then Return descripcion.Description
            End If
            Return valor.ToString()
        End Function

    End Class

End Namespace
