''' <summary>
''' Copies the state of one object onto another of the same type, so an object loaded from a file
''' can fill an instance that callers and bound views already hold.
''' </summary>
Public NotInheritable Class Mapping

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Every public property of T that can be read and written, and takes no index, gets the value
    ''' that Origen holds, through its setter.
    ''' </summary>
    Public Shared Sub GenericMapping(Of T)(ByVal Origen As T, ByVal Destino As T)
        For Each propiedad As Reflection.PropertyInfo In GetType(T).GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
            If propiedad.CanRead AndAlso propiedad.CanWrite AndAlso propiedad.GetIndexParameters().Length = 0 Then
                propiedad.SetValue(Destino, propiedad.GetValue(Origen, Nothing), Nothing)
            End If
        Next
    End Sub

End Class
