' A city name and its province, serialized under root CP with the short elements N and P, and
' sorted by name alone, so two entries with equal names compare as 0 whatever their provinces.
Imports System.Runtime.InteropServices
Imports System.Xml.Serialization

<Serializable, Guid("274ED70E-CFC3-4037-BFD3-03374D640BED"), XmlRoot("CP")>
Public Class CiudadProvincia
    Implements IComparable, ICiudadProvincia

    <XmlElement(ElementName:="N")>
    Public Property Nombre As String Implements ICiudadProvincia.Nombre

    <XmlElement(ElementName:="P")>
    Public Property Provincia As String Implements ICiudadProvincia.Provincia


    Public Function CompareTo(obj As Object) As Integer Implements ICiudadProvincia.CompareTo, IComparable.CompareTo
        Dim otraCiudad As CiudadProvincia = DirectCast(obj, CiudadProvincia)
        Return String.Compare(Me.Nombre, otraCiudad.Nombre)
    End Function
End Class
