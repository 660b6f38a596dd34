''' <summary>
''' Towns and the province each belongs to. DiccionarioCiudadesProvincias is the class behind it.
''' </summary>
<System.Runtime.InteropServices.Guid("893D712B-30BB-43BE-B279-A50D37ADBF87")>
Public Interface IDiccionarioCiudadesProvincias

    Property CiudadesProvincias As List(Of CiudadProvincia)

    Sub Guardar()
    Sub GuardarComo(ByVal Path As String)
    Sub ForzarCarga()
    Sub CrearNuevaCiudadProvincia(ByVal NombreCiudad As String, ByVal NombreProvincia As String)
    Function ObtenerProvincia(ByVal NombreCiudad As String) As String
    Function ExisteCiudad(ByVal NombreCiudad As String) As Boolean
    Function ObtenerCiudades(ByVal Provincia As String) As List(Of String)
    Function ObtenerListaCiudadesProvincias() As IEnumerable(Of ICiudadProvincia)
    Function ObtenerArrayCiudadesProvincias() As ICiudadProvincia()

End Interface
