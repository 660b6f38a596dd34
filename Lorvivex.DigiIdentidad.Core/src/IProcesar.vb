Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Lorvivex.ImageUtilities.Interfaces

''' <summary>
''' The processing engine as its callers (ntnIdentidad, ntnFactoria, the English facade and the main
''' program) see it: the options of a run, the documents it leaves and the ways to start one. Every
''' start returns an IResultado; Procesar is the class behind it.
''' </summary>
<Guid("AFE9BCDB-8082-4FFC-8066-1472E7970706")>
Public Interface IProcesar

    Property AsignarZonaimagen_Anverso As ZonaImagen
    Property AsignarZonaimagen_Reverso As ZonaImagen
    Property HandlerVentana As IntPtr

    Property EscanerOrigenPapel As eEscanerOrigenPapel
    Property EscanerOrigenCamaPlanaManualCrearArchivoEsperaReverso As Boolean
    Property EscanerOrigenCamaPlanaManualMostrarFormularioConImagenEsperaReverso As Boolean
    Property EscanerObtenerSoloUnaCara As Boolean
    Property EscanerObtenerSoloUnaCaraAnverso As Boolean
    Property EscanerObtenerVariosDocumentos As Boolean
    Property EscanerObtenerVariosDocumentosCalidad As Integer
    Property EscanerIntercalarVariosDocumentos As Boolean
    Property EscanerMostrarVentanaProgreso As Boolean
    Property EscanerNumeroDocumentosAProcesar As Integer
    Property EscanerMostrarVentanaConfiguracion As Boolean
    Property EscanerRetardoCamaPlana As Integer
    Property EscanerRecortePorTamano As Boolean
    Property EscanerColorImagen As EnumColorImagen

    Property DocumentosProcesados As List(Of IntnDocumentoIdentidad)
    Property ArrayDocumentosProcesados As IntnDocumentoIdentidad()
    Property DocumentoProcesado As IntnDocumentoIdentidad
    Property ProcesarTipoDocEspecifico As ntnTipoDocumento
    Property ObtenerFoto As Boolean
    Property ObtenerFirma As Boolean
    Property ProcesarRutaCarpetaOriginales As String

    Event ElementoProcesado(Documento As IntnDocumentoIdentidad)
    Event ProcesoCompletado(value As IResultado)
    Event ProcesoIniciado(value As Integer)

    Property sBackgroundWorker As BackgroundWorker
    Property ObtenerSoloDatos As Boolean
    Property LeerSoloICAO As Boolean
    Property LeerAcuseDeRecibo As Boolean
    Property AcuseDeReciboID As String
    Property ObtenerNumeroSoporteconConfianza As Boolean
    Property ObtenerSoloNumeroDocumento As Boolean
    Property ProcesarA4Fotocopia As Boolean
    Property AlProcesarDetectarTipoDocumentNoLeerDoc As Boolean
    Property ImagenesObtenidasCamara As Boolean

    Function ProcesarDesdeEscaner() As IResultado
    Function ProcesarDesdeCarpeta() As IResultado
    Function ProcesarArchivo() As IResultado
    Function ProcesarDesdeStream(CaraA_Stream As Stream, CaraB_Stream As Stream) As IResultado
    Function EscanearDi() As IResultado
    Function ReLeerDatos_DocumentoProcesado() As IResultado
    Function TodosSonPasaportes(ByRef EsPasaporte As Boolean) As IResultado

End Interface
