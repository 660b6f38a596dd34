' Copies, by reflection, the writable value-type, enum and string properties of one object onto
' the same-named property of another, when that property is writable and has exactly the same
' type.
Imports System.Reflection

Namespace DigiIdentidad.OMR.Acuses
Public Class ReflectionUtility

  Public Shared Function IsIntegralType(t As Type) As Boolean
    Return t.IsValueType OrElse t.IsEnum OrElse t.Equals(GetType(String))
  End Function


  Public Shared Sub CopyIntegralPropertiesWithExactNameAndType(sourceObject As Object, destinationObject As Object)

    If sourceObject IsNot Nothing Then

      For Each propcurrent In sourceObject.GetType().GetProperties(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).Where(Function(f) f.CanWrite And IsIntegralType(f.PropertyType))

        ' Looked up by name only, so just public properties match here, although the source side
        ' also lists non-public ones.
        Dim propdestin As PropertyInfo = destinationObject.GetType().GetProperty(propcurrent.Name)

        If propdestin IsNot Nothing AndAlso propdestin.CanWrite Then
          If propcurrent.PropertyType Is propdestin.PropertyType Then

            Dim Valor As Object = propcurrent.GetValue(sourceObject, Nothing)
            propdestin.SetValue(destinationObject, Valor, Nothing)
          End If
        End If
      Next
    End If

  End Sub

End Class
End Namespace
