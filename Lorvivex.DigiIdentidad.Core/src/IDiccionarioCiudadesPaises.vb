''' <summary>
''' Cities and the country each belongs to. DiccionarioCiudadesPaises is the class behind it.
''' </summary>
<System.Runtime.InteropServices.Guid("1265C910-8481-4109-A131-289944BC4BED")>
Public Interface IDiccionarioCiudadesPaises

    Property CiudadesPaises As List(Of CiudadPais)

    Sub Guardar()
    Sub GuardarComo(ByVal Path As String)
    Sub ForzarCarga()
    Sub EliminarClave(ByVal Ciudad As String)
    Sub CrearNuevaCiudad(ByVal Ciudad As String, ByVal Pais As String)
    Function ExisteCiudad(ByVal Ciudad As String) As Boolean
    Function ObtenerPais(ByVal Ciudad As String) As String
    Function ObtenerListaDeCiudades() As ICollection(Of String)
    Function ObtenerArrayDeCiudades() As String()

End Interface
