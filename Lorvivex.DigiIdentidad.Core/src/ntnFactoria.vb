' Gives COM callers a single, fixed-GUID entry point for obtaining the library's main objects
' through their interfaces. Each method takes no arguments and returns a new instance of one
' concrete class typed as its interface. The factory keeps no state, so its methods can be called
' in any order and repeated calls yield separate objects.
Imports System.Runtime.InteropServices
Imports Lorvivex.DigiIdentidad.Comun.Tipos
Imports System
Imports Lorvivex.DigiIdentidad.Core.Configuracion
Imports Lorvivex.DigiIdentidad.Core.Configuracion.Clases
Imports Lorvivex.DigiIdentidad.Core.Configuracion.Tipos
Imports Lorvivex.DigiIdentidad.Tipos
Imports Lorvivex.ImageUtilities.Interfaces
Imports Lorvivex.CMC7Reader.Interfaces
Imports Lorvivex.BarcodeReader.Interfaces
Imports Lorvivex.DigiIdentidad.DeteccionTipos


''' <summary>
'''     Factoría para instanciar desde COM las clases principales de la DLL
''' </summary>
''' <remarks></remarks>
<Guid("3BF0CBB4-DAE7-4A39-A319-B6A3C89B7F76")>
Public Class ntnFactoria
    Implements IntnFactoria


    ''' <summary>
    '''     Crea una identidad
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CrearIntnIdentidad() As IntnIdentidad Implements IntnFactoria.CrearIntnIdentidad
        ' The identity returned here already holds its own Procesar, set by its constructor, and
        ' creates its configuration only when that is first read.
        Return New ntnIdentidad
    End Function


    ''' <summary>
    '''     Crea una ficha (agrupación de identidades)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CrearIntnDocumentoIdentidad() As IntnDocumentoIdentidad _
        Implements IntnFactoria.CrearIntnDocumentoIdentidad
        Return New ntnDocumentoIdentidad
    End Function

    Public Function CrearIProcesar() As IProcesar _
        Implements IntnFactoria.CrearIProcesar
        ' This Procesar is unrelated to the one an identity builds for itself; to use it with an
        ' identity, assign it to that identity's Procesar property.
        Return New Procesar
    End Function

    Public Function CrearIConfig() As IConfig _
        Implements IntnFactoria.CrearIConfig
        ' A Config created here is separate from the one an identity creates lazily, unless it is
        ' assigned to that identity's Configuracion property.
        Return New Config
    End Function


    Public Function CrearIntnConsultarEstadoLicencia() As IntnConsultarEstadoLicencia _
        Implements IntnFactoria.CrearIntnConsultarEstadoLicencia
        Return New ntnConsultarEstadoLicencia
    End Function

    Public Function CrearIConfiguracionCOM() As Lorvivex.DigiIdentidad.Core.Configuracion.IConfiguracionCOM _
        Implements IntnFactoria.CrearIConfiguracionCOM
        Return New Lorvivex.DigiIdentidad.Core.Configuracion.ConfiguracionCOM
    End Function

    Public Function CrearIDiccionariosCOM() As IDiccionariosCOM _
        Implements IntnFactoria.CrearIDiccionariosCOM
        Return New DiccionariosCOM
    End Function
End Class
