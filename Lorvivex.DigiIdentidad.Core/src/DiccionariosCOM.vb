''' <summary>
''' Fixed COM class identifier; changing it breaks clients registered against this class.
''' </summary>
<System.Runtime.InteropServices.Guid("86B44A32-155A-4AD2-BB96-BF2666F4C242")>
Public Class DiccionariosCOM
    Implements IDiccionariosCOM

    Private _CapitalesProvincias As IDiccionarioCiudadesProvincias

    Public Property Provincias As IDiccionarioGenerico Implements IDiccionariosCOM.Provincias

    ''' <summary>
    ''' Diccionario clave-lista(pais) de las ciudades más grandes del mundo
    ''' </summary>
    Public Property CiudadesPaises As IDiccionarioCiudadesPaises Implements IDiccionariosCOM.CiudadesPaises


    ''' <summary>
    ''' Behaves like the other properties; the field is only its backing store.
    ''' </summary>
    Public Property CiudadesProvincias As IDiccionarioCiudadesProvincias Implements IDiccionariosCOM.CiudadesProvincias
        Get
            Return _CapitalesProvincias
        End Get
        Set(value As IDiccionarioCiudadesProvincias)
            _CapitalesProvincias = value
        End Set
    End Property

    ''' <summary>
    ''' Diccionario clave-lista(nombre propio) de los setecientos apellidos más comunes
    ''' </summary>
    Public Property NombresPropios As IDiccionarioGenerico Implements IDiccionariosCOM.NombresPropios

    ''' <summary>
    ''' Diccionario de las ciudades más grandes del mundo
    ''' </summary>
    Public Property GrandesCiudades As IDiccionarioGenerico Implements IDiccionariosCOM.GrandesCiudades

    ''' <summary>
    ''' Diccionario con las principales localidades del mundo
    ''' </summary>
    Public Property Localidades As IDiccionarioGenerico Implements IDiccionariosCOM.Localidades

    ''' <summary>
    ''' Diccionario clave-lista(pais) de los setecientos apellidos más comunes
    ''' </summary>
    Public Property Paises As IDiccionarioGenerico Implements IDiccionariosCOM.Paises

    ''' <summary>
    ''' Información de los países
    ''' </summary>
    Public Property PaisesInformacion As IDiccionarioInformacionPaises Implements IDiccionariosCOM.PaisesInformacion

    ''' <summary>
    ''' Diccionario clave-lista(Nacionalidad) de los setecientos apellidos más comunes
    ''' </summary>
    Public Property Nacionalidades As IDiccionarioGenerico Implements IDiccionariosCOM.Nacionalidades

    ''' <summary>
    ''' Diccionario clave-lista(nacionalidad) de los setecientos apellidos más comunes
    ''' </summary>
    Public Property Trigramas As IDiccionarioGenerico Implements IDiccionariosCOM.Trigramas

    ''' <summary>
    ''' Diccionario clave-lista(apellido) de los setecientos apellidos más comunes
    ''' </summary>
    Public Property Apellidos As IDiccionarioGenerico Implements IDiccionariosCOM.Apellidos

    ''' <summary>
    ''' Diccionario clave-lista(calle) de las calles más comunes en espapaña
    ''' </summary>
    Public Property Vias As IDiccionarioGenerico Implements IDiccionariosCOM.Vias

    ''' <summary>
    ''' COM clients create this class through this parameterless constructor. Each property is read
    ''' once here from Diccionarios, so a later reload is seen only if it updates those same objects
    ''' instead of replacing them.
    ''' </summary>
    Public Sub New()
        Me.Provincias = Diccionarios.Provincias
        Me.CiudadesPaises = Diccionarios.CiudadesPaises
        Me.CiudadesProvincias = Diccionarios.CiudadesProvincias
        Me.NombresPropios = Diccionarios.NombresPropios
        Me.GrandesCiudades = Diccionarios.GrandesCiudades
        Me.Localidades = Diccionarios.Localidades
        Me.Paises = Diccionarios.Paises
        Me.PaisesInformacion = Diccionarios.PaisesInformacion
        Me.Nacionalidades = Diccionarios.Nacionalidades
        Me.Trigramas = Diccionarios.Trigramas
        Me.Apellidos = Diccionarios.Apellidos
        Me.Vias = Diccionarios.Vias
    End Sub


    ''' <summary>
    ''' Vuelve a cargar TODOS los Diccionarios, salvo los deshabilitados
    ''' </summary>
    Public Sub VolverACargarDiccionarios() Implements IDiccionariosCOM.VolverACargarDiccionarios

        ' Acts on the shared Diccionarios, not on the references held by this instance; see the
        ' constructor.
        Diccionarios.VolverACargarDiccionarios()
    End Sub

    ''' <summary>
    ''' Guarda TODOS los Diccionarios
    ''' </summary>
    Public Sub GuardarDiccionarios() Implements IDiccionariosCOM.GuardarDiccionarios
        ' Reassigning a property of this instance does not change what Diccionarios holds, so it
        ' has no effect on this save.
        Diccionarios.GuardarDiccionarios()
    End Sub


End Class
