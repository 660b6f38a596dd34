''' <summary>
''' Countries with their trigram and nationality. DiccionarioInformacionPaises is the class behind it.
''' </summary>
<System.Runtime.InteropServices.Guid("BFCFD6A5-C341-48C0-B747-1F8FB36BF9C4")>
Public Interface IDiccionarioInformacionPaises

    Sub Guardar()
    Sub GuardarComo(ByVal Path As String)
    Sub ForzarCarga()
    Sub CrearNuevoPais(ByVal NombrePais As String, ByVal Trigrama As String, ByVal Nacionalidad As String)
    Function ObtenerTrigrama(ByVal NombrePais As String) As String
    Function ObtenerNacionalidad(ByVal NombrePais As String) As String
    Function ObtenerNacionalidadDesdeTrigrama(ByVal Trigrama As String) As String
    Function ObtenerNombrePais(ByVal Trigrama As String) As String
    Function ObtenerListaPaises() As List(Of Pais)
    Function ObtenerArrayPaises() As IPais()

End Interface
