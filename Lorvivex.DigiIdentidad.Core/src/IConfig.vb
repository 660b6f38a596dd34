Imports System.Runtime.InteropServices

''' <summary>
''' Scanner choice and the per-feature licence questions, as callers reach them through
''' ntnIdentidad.Configuracion or ntnFactoria.CrearIConfig; Config is the class behind it.
''' </summary>
<Guid("E7BCABBB-F018-4D05-A49F-4EBC317EE099")>
Public Interface IConfig

    Property HandlerVentana As IntPtr
    Property EscanerNombre As String
    Property EscanerConCamaPlana As Integer

    Function EscanerSeleccionar() As IResultado
    Function EscanerSeleccionarPorNombre(Nombre As String) As IResultado
    Function EscanerAbrirConfigurador() As IResultado
    Function ObtenerListaEscaneres() As IList(Of String)
    Function ObtenerListaEscaneresCOM() As String()

    Function ComprobarPermisoLecturaCMC7() As Boolean
    Function SolicitarLicenciaLecturaCMC7() As Boolean
    Function ComprobarPermisoLecturaCodigosBarras() As Boolean
    Function SolicitarLicenciaLecturaCodigosBarras() As Boolean
    Function ComprobarPermisoLecturaAcusesDeRecibo() As Boolean
    Function ComprobarPermisoEscanIdentidad() As Boolean

End Interface
