' A city and its country, written to XML as the short elements C and P, and ordered by city name
' alone through culture-aware String.Compare.
Imports System.Runtime.InteropServices
Imports System.Xml.Serialization

<Serializable, Guid("8E82A6F5-61BD-4216-8793-2B35B5F4568E")>
Public Class CiudadPais
    Implements System.IComparable, ICiudadPais

    <XmlElement(ElementName:="C")>
    Public Property Ciudad As String Implements ICiudadPais.Ciudad
    <XmlElement(ElementName:="P")>
    Public Property Pais As String Implements ICiudadPais.Pais

    Public Function CompareTo(obj As Object) As Integer Implements ICiudadPais.CompareTo, System.IComparable.CompareTo
        ' Any argument that is not a CiudadPais makes DirectCast throw InvalidCastException.
        Dim CiudadPais As CiudadPais = DirectCast(obj, CiudadPais)
        Return String.Compare(Me.Ciudad, CiudadPais.Ciudad)
    End Function
End Class
