''' <summary>
''' The engine's dictionaries in one object, for COM callers and the English facade.
''' DiccionariosCOM is the class behind it.
''' </summary>
<System.Runtime.InteropServices.Guid("C4A261D4-8A65-46C9-829A-E01D972F84D9")>
Public Interface IDiccionariosCOM

    Property Provincias As IDiccionarioGenerico
    Property CiudadesPaises As IDiccionarioCiudadesPaises
    Property CiudadesProvincias As IDiccionarioCiudadesProvincias
    Property NombresPropios As IDiccionarioGenerico
    Property GrandesCiudades As IDiccionarioGenerico
    Property Localidades As IDiccionarioGenerico
    Property Paises As IDiccionarioGenerico
    Property PaisesInformacion As IDiccionarioInformacionPaises
    Property Nacionalidades As IDiccionarioGenerico
    Property Trigramas As IDiccionarioGenerico
    Property Apellidos As IDiccionarioGenerico
    Property Vias As IDiccionarioGenerico

    Sub VolverACargarDiccionarios()
    Sub GuardarDiccionarios()

End Interface
