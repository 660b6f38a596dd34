' Holds one shared instance of each lookup dictionary, built from paths in Configuracion, and
' offers bulk reload and bulk save over all of them. The module constructor creates every instance
' before any member is first used, so callers read the properties directly.
' VolverACargarDiccionarios and GuardarDiccionarios call ForzarCarga and Guardar on the same
' twelve properties.
Imports System.Runtime.InteropServices
Imports Lorvivex.DigiIdentidad.Core.Configuracion

<Guid("C2FE46B0-A440-4A82-B680-EFDCC2ECAD83")>
Public Module Diccionarios

    ''' <summary>
    ''' The setters are public, so any property can be swapped for another implementation. The bulk
    ''' methods then act on whatever instance is present, and a property left as Nothing makes them
    ''' throw partway through the list.
    ''' </summary>
    Public Property Provincias As IDiccionarioGenerico
    Public Property CiudadesPaises As IDiccionarioCiudadesPaises
    Public Property CiudadesProvincias As IDiccionarioCiudadesProvincias
    Public Property NombresPropios As IDiccionarioGenerico
    Public Property Localidades As IDiccionarioGenerico
    Public Property Paises As IDiccionarioGenerico
    Public Property GrandesCiudades As IDiccionarioGenerico
    Public Property PaisesInformacion As IDiccionarioInformacionPaises
    Public Property Nacionalidades As IDiccionarioGenerico
    Public Property Trigramas As IDiccionarioGenerico
    Public Property Apellidos As IDiccionarioGenerico
    Public Property Vias As IDiccionarioGenerico

    ''' <summary>
    ''' No call here is guarded, so when an exception escapes, the dictionaries before the failing
    ''' one have already been reloaded and the rest have not.
    ''' </summary>
    Public Sub VolverACargarDiccionarios()
        Provincias.ForzarCarga()
        CiudadesPaises.ForzarCarga()
        CiudadesProvincias.ForzarCarga()
        GrandesCiudades.ForzarCarga()
        NombresPropios.ForzarCarga()
        Localidades.ForzarCarga()
        Paises.ForzarCarga()
        PaisesInformacion.ForzarCarga()
        Nacionalidades.ForzarCarga()
        Trigramas.ForzarCarga()
        Apellidos.ForzarCarga()
        Vias.ForzarCarga()
    End Sub

    Public Sub GuardarDiccionarios()
        Provincias.Guardar()
        CiudadesPaises.Guardar()
        CiudadesProvincias.Guardar()
        GrandesCiudades.Guardar()
        NombresPropios.Guardar()
        Localidades.Guardar()
        Paises.Guardar()
        PaisesInformacion.Guardar()
        Nacionalidades.Guardar()
        Trigramas.Guardar()
        Apellidos.Guardar()
        Vias.Guardar()
    End Sub

    ''' <summary>
    ''' Paths are read from Configuracion once, when the module is initialized. ForzarCarga takes no
    ''' path, so a later change to a configured path is not passed to the existing instances by this
    ''' module.
    ''' </summary>
    Sub New()

        Provincias = New DiccionarioGenerico(Configuracion.RutaDelDiccionarioDeProvincias)
        CiudadesPaises = New DiccionarioCiudadesPaises(Configuracion.RutaDelDiccionarioDeCiudadesPaises)
        CiudadesProvincias = New DiccionarioCiudadesProvincias(Configuracion.RutaDelDiccionarioDeCiudadesProvincias)
        NombresPropios = New DiccionarioGenerico(Configuracion.RutaDelDiccionarioDeNombresPropios)
        Localidades = New DiccionarioGenerico(Configuracion.RutaDelDiccionarioDeLocalidades)
        Paises = New DiccionarioGenerico(Configuracion.RutaDelDiccionarioDePaises)
        GrandesCiudades = New DiccionarioGenerico(Configuracion.RutaDelDiccionarioDeGrandesCiudades)
        PaisesInformacion = New DiccionarioInformacionPaises(Configuracion.RutaDelDiccionarioDePaisesInformacion)
        Nacionalidades = New DiccionarioGenerico(Configuracion.RutaDelDiccionarioDeNacionalidades)
        Trigramas = New DiccionarioGenerico(Configuracion.RutaDelDiccionarioDeTrigramas)
        Apellidos = New DiccionarioGenerico(Configuracion.RutaDelDiccionarioDeApellidos)
        Vias = New DiccionarioGenerico(Configuracion.RutaDelDiccionarioDeVias)

    End Sub

End Module
