''' <summary>
''' Holds a country's Nombre, Nacionalidad and Trigrama. CompareTo orders countries by Nombre
''' through culture-sensitive String.Compare and throws InvalidCastException for non-Pais arguments.
''' </summary>
<Serializable>
<System.Runtime.InteropServices.Guid("29457FF3-5BC7-4E01-9C9C-5AB6B4CDB3B9")> _
Public Class Pais
    Implements IComparable
    Implements IPais

    Public Property Nombre As String Implements IPais.Nombre
    Public Property Nacionalidad As String Implements IPais.Nacionalidad
    Public Property Trigrama As String Implements IPais.Trigrama


    Public Function CompareTo(obj As Object) As Integer Implements IPais.CompareTo, IComparable.CompareTo
        Dim otroObjeto As Pais = CType(obj, Pais)

        Return String.Compare(Me.Nombre, otroObjeto.Nombre)
    End Function

End Class
