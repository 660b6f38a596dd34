' A COM-facing wrapper whose members each forward unchanged to the matching Configuracion member,
' adding no checks, caching or state of their own. It keeps no fields, so every ConfiguracionCOM
' instance reads and writes the same settings, and a Set call made through one is seen by all the
' others. None of the Set members here call GuardarCambiosDeConfiguracion. Whether a change
' outlives the process therefore depends on Configuracion and on that separate call.
Imports System.Runtime.InteropServices

Namespace Configuracion
    'GUID ASIGNADO
    <Guid("D48CD636-FA76-4783-B2B1-5A054055614D")>
    Public Class ConfiguracionCOM
        Implements IConfiguracionCOM

        Public Sub GuardarCambiosDeConfiguracion() Implements IConfiguracionCOM.GuardarCambiosDeConfiguracion
            Configuracion.GuardarCambiosDeConfiguracion()
        End Sub
        ''' <summary>
        ''' The dictionary path getters return whatever Configuracion returns, with no existence
        ''' check here, so callers must cope with a path whose file is absent.
        ''' </summary>
        Public Function RutaDelDiccionarioDeApellidos() As String Implements IConfiguracionCOM.RutaDelDiccionarioDeApellidos
            Return Configuracion.RutaDelDiccionarioDeApellidos()
        End Function
        Public Function RutaDelDiccionarioDeProvincias() As String Implements IConfiguracionCOM.RutaDelDiccionarioDeProvincias
            Return Configuracion.RutaDelDiccionarioDeProvincias()
        End Function
        ''' <summary>
        ''' The COM name says capitals, but the value comes from RutaDelDiccionarioDeCiudadesPaises,
        ''' so clients asking for capitals get the city-to-country dictionary path.
        ''' </summary>
        Public Function RutaDelDiccionarioDeCapitales() As String Implements IConfiguracionCOM.RutaDelDiccionarioDeCapitales
            Return Configuracion.RutaDelDiccionarioDeCiudadesPaises()
        End Function
        Public Function RutaDelDiccionarioDeGrandesCiudades() As String Implements IConfiguracionCOM.RutaDelDiccionarioDeGrandesCiudades
            Return Configuracion.RutaDelDiccionarioDeGrandesCiudades()
        End Function
        ''' <summary>
        ''' In the same way, the provincial-capitals name is served by
        ''' RutaDelDiccionarioDeCiudadesProvincias.
        ''' </summary>
        Public Function RutaDelDiccionarioDeCapitalesProvincias() As String Implements IConfiguracionCOM.RutaDelDiccionarioDeCapitalesProvincias
            Return Configuracion.RutaDelDiccionarioDeCiudadesProvincias()
        End Function
        Public Function RutaDelDiccionarioDeNombresPropios() As String Implements IConfiguracionCOM.RutaDelDiccionarioDeNombresPropios
            Return Configuracion.RutaDelDiccionarioDeNombresPropios()
        End Function
        Public Function RutaDelDiccionarioDeLocalidades() As String Implements IConfiguracionCOM.RutaDelDiccionarioDeLocalidades
            Return Configuracion.RutaDelDiccionarioDeLocalidades()
        End Function
        Public Function RutaDelDiccionarioDeNacionalidades() As String Implements IConfiguracionCOM.RutaDelDiccionarioDeNacionalidades
            Return Configuracion.RutaDelDiccionarioDeNacionalidades()
        End Function
        ''' <summary>
        ''' Called without parentheses, which VB allows for a parameterless member, so this line
        ''' reads the same whether Configuracion exposes it as a function or as a property.
        ''' </summary>
        Public Function RutaDelDiccionarioDePaises() As String Implements IConfiguracionCOM.RutaDelDiccionarioDePaises
            Return Configuracion.RutaDelDiccionarioDePaises
        End Function
        Public Function RutaDelDiccionarioDePaisesInformacion() As String Implements IConfiguracionCOM.RutaDelDiccionarioDePaisesInformacion
            Return Configuracion.RutaDelDiccionarioDePaisesInformacion
        End Function
        Public Function RutaDelDiccionarioDeTrigramas() As String Implements IConfiguracionCOM.RutaDelDiccionarioDeTrigramas
            Return Configuracion.RutaDelDiccionarioDeTrigramas()
        End Function
        Public Function RutaDelDiccionarioDeVias() As String Implements IConfiguracionCOM.RutaDelDiccionarioDeVias
            Return Configuracion.RutaDelDiccionarioDeVias()
        End Function
        Public Function RutaCarpetaTemporal() As String Implements IConfiguracionCOM.RutaCarpetaTemporal
            Return Configuracion.RutaCarpetaTemporal()
        End Function
        ''' <summary>
        ''' Paired with SetRutaArchivoEsperaReversoEscanerCamaPlanaManual below; both go to the same
        ''' Configuracion setting.
        ''' </summary>
        Public Function RutaArchivoEsperaReversoEscanerCamaPlanaManual() As String Implements IConfiguracionCOM.RutaArchivoEsperaReversoEscanerCamaPlanaManual
            Return Configuracion.RutaArchivoEsperaReversoEscanerCamaPlanaManual
        End Function
        ''' <summary>
        ''' The path is passed on unvalidated; null, empty or nonexistent paths are not rejected at
        ''' this level.
        ''' </summary>
        Public Sub SetRutaArchivoEsperaReversoEscanerCamaPlanaManual(ByVal Ruta As String) Implements IConfiguracionCOM.SetRutaArchivoEsperaReversoEscanerCamaPlanaManual
            Configuracion.SetRutaArchivoEsperaReversoEscanerCamaPlanaManual(Ruta)
        End Sub

        ''' <summary>
        ''' A plain string pass-through; SetEscanerNombre below writes the value this returns.
        ''' </summary>
        Public Function GetEscanerNombre() As String Implements IConfiguracionCOM.GetEscanerNombre
            Return Configuracion.GetEscanerNombre()
        End Function

        Public Sub SetEscanerNombre(ByVal Nombre As String) Implements IConfiguracionCOM.SetEscanerNombre
            Configuracion.SetEscanerNombre(Nombre)
        End Sub

        Public Function GetEscanerLampara() As Integer Implements IConfiguracionCOM.GetEscanerLampara
            Return Configuracion.GetEscanerLampara()
        End Function

        ''' <summary>
        ''' The integer goes straight through with no range check here, so any limits on lamp values
        ''' are Configuracion's to enforce.
        ''' </summary>
        Public Sub SetEscanerLampara(ByVal IntValor As Integer) Implements IConfiguracionCOM.SetEscanerLampara
            Configuracion.SetEscanerLampara(IntValor)
        End Sub

        ''' <summary>
        ''' These two setters select English or Castilian localization; GetLocalizacion returns
        ''' Configuracion's current value as a string, in whatever format Configuracion produces.
        ''' </summary>
        Public Sub SetLocalizacionEnIngles() Implements IConfiguracionCOM.SetLocalizacionEnIngles
            Configuracion.SetLocalizacionEnIngles()
        End Sub

        Public Sub SetLocalizacionEnCastellano() Implements IConfiguracionCOM.SetLocalizacionEnCastellano
            Configuracion.SetLocalizacionEnCastellano()
        End Sub

        Public Function GetLocalizacion() As String Implements IConfiguracionCOM.GetLocalizacion
            Return Configuracion.GetLocalizacion()
        End Function

        ''' <summary>
        ''' The message text, button text and image path below each form a get/set pair over one
        ''' Configuracion setting, with no validation here.
        ''' </summary>
        Public Function GetTextoMensajeFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual() As String Implements IConfiguracionCOM.GetTextoMensajeFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual
            Return Configuracion.GetTextoMensajeFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual
        End Function
        Public Sub SetTextoMensajeFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual(mensaje As String) Implements IConfiguracionCOM.SetTextoMensajeFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual
            Configuracion.SetTextoMensajeFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual(mensaje)
        End Sub
        Public Function GetTextoBotonFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual() As String Implements IConfiguracionCOM.GetTextoBotonFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual
            Return Configuracion.GetTextoBotonFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual
        End Function
        Public Sub SetTextoBotonFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual(texto As String) Implements IConfiguracionCOM.SetTextoBotonFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual
            Configuracion.SetTextoBotonFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual(texto)
        End Sub

        Public Function GetRutaImagenFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual() As String Implements IConfiguracionCOM.GetRutaImagenFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual
            Return Configuracion.GetRutaImagenFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual
        End Function
        Public Sub SetRutaImagenFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual(ruta As String) Implements IConfiguracionCOM.SetRutaImagenFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual
            Configuracion.SetRutaImagenFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual(ruta)
        End Sub

        ''' <summary>
        ''' Custom keys are addressed by section and key name; creation, overwriting and the
        ''' handling of a missing section are all decided by Configuracion.
        ''' </summary>
        Public Sub CambiarClavePersonalizada(seccion As String, clave As String, NuevoValor As String) Implements IConfiguracionCOM.CambiarClavePersonalizada
            Configuracion.CambiarClavePersonalizada(seccion, clave, NuevoValor)
        End Sub
        ''' <summary>
        ''' Call ExisteClavePersonalizada or ExisteSeccionPersonalizada first when absence matters,
        ''' because what this returns for a missing key is up to Configuracion.
        ''' </summary>
        Public Function LeerClavePersonalizada(seccion As String, clave As String) As String Implements IConfiguracionCOM.LeerClavePersonalizada
            Return Configuracion.LeerClavePersonalizada(seccion, clave)
        End Function
        ''' <summary>
        ''' Checks one key within the given section; ExisteSeccionPersonalizada tests the section
        ''' alone.
        ''' </summary>
        Public Function ExisteClavePersonalizada(seccion As String, clave As String) As Boolean Implements IConfiguracionCOM.ExisteClavePersonalizada
            Return Configuracion.ExisteClavePersonalizada(seccion, clave)
        End Function
        Public Function ExisteSeccionPersonalizada(seccion As String) As Boolean Implements IConfiguracionCOM.ExisteSeccionPersonalizada
            Return Configuracion.ExisteSeccionPersonalizada(seccion)
        End Function

        ''' <summary>
        ''' Setting this changes the configuration file path for every instance, since no copy is
        ''' kept here.
        ''' </summary>
        Public Property PathDelFicheroDeConfiguracion As String Implements IConfiguracionCOM.PathDelFicheroDeConfiguracion
            Get
                Return Configuracion.PathDelFicheroDeConfiguracion
            End Get
            Set(value As String)
                Configuracion.PathDelFicheroDeConfiguracion = value
            End Set
        End Property
    End Class
End Namespace
