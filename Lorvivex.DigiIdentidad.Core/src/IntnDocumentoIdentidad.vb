' Contract for one read identity document as seen by .NET and COM clients: the document's type,
' each face's type and rotation, image paths, text fields each with an Integer confidence beside
' it, MRZ text, and barcode, cheque and AcuseRecibo results. Its methods render the document as
' HTML, export it to CSV or XML, save its images together or separately, and return the faces as
' base64 or the fields as a dictionary.
Imports Lorvivex.BarcodeReader.Interfaces
Imports Lorvivex.CMC7Reader.Interfaces
Imports Lorvivex.DigiIdentidad.OMR.Acuses
Imports System.ComponentModel

''' <summary>
''' This GUID is the interface's COM identity, and COM clients bind to its members by position, so
''' new members go only at the end and existing ones keep their order and signatures.
''' </summary>
<System.Runtime.InteropServices.Guid("7272C8DB-A488-4B5F-B5EE-4DD38E1F86BD")>
Public Interface IntnDocumentoIdentidad

    Property NumOrden As Integer

    ''' <summary>
    ''' TipoDeDocumento uses ntnTipoDocumento and the two face properties use ntnTipoCarasDocumento,
    ''' which are numbered independently; in both, 0 (DNI, DNICaraA) is the type's default and
    ''' unknown is -1, so a backing field left unassigned reads as a DNI rather than as unknown.
    ''' </summary>
    Property TipoDeDocumento As ntnTipoDocumento
    Property TipoDeDocumentoAnverso As ntnTipoCarasDocumento
    Property TipoDeDocumentoReverso As ntnTipoCarasDocumento
    Property CarasAlternadas As Boolean

    Property RotacionCaraA As Integer
    Property RotacionCaraB As Integer

    Property RutaImagenAnverso As String
    Property RutaImagenReverso As String
    Property RutaImagenFoto As String
    Property RutaImagenFirma As String

    Property NumeroDocumento As String
    Property NumeroDocumentoConfianza As Integer

    Property NombrePropio As String
    Property NombrePropioConfianza As Integer
    Property NombreApellidoPrimero As String
    Property NombreApellidoPrimeroConfianza As Integer
    Property NombreApellidoSegundo As String
    Property NombreApellidoSegundoConfianza As Integer

    ''          /* Variable utilizada para 2 apellidos en el DNI validar que el primer apellido tiene varias palabras */
    Property NombreApellidoPrimeroBis As String
    Property NombreApellidoSegundoBis As String
    Property NombrePropioBis As String


    ''' <summary>
    ''' Dates are held as String, unlike the Date-typed FechaCaducidad of IntnInformacionLicencia,
    ''' so comparing or ordering them needs parsing first.
    ''' </summary>
    Property FechaExpedicion As String
    Property FechaExpedicionConfianza As Integer
    Property FechaCaducidad As String
    Property FechaCaducidadConfianza As Integer


    Property CodigoPais As String
    Property CodigoPaisConfianza As Integer
    Property Nacion As String

    Property LugarNacimiento As String
    Property LugarNacimientoConfianza As Integer
    Property ProvinciaNacimiento As String
    Property ProvinciaNacimientoConfianza As Integer
    Property FechaNacimiento As String
    Property FechaNacimientoConfianza As Integer
    Property FechaNacimientoCaraA As String
    Property NombrePadres As String
    Property NombrePadresConfianza As Integer

    Property Sexo As ntnSexo
    Property SexoConfianza As Integer

    Property Domicilio As String
    Property DomicilioConfianza As Integer

    Property Localidad As String
    Property LocalidadConfianza As Integer

    Property Provincia As String
    Property ProvinciaConfianza As Integer
    Property OcrB As String
    Property Observaciones As String

    Property ProvinciaNacimientoEsUnPais As Boolean

    ''' <summary>
    ''' List(Of T) is generic and cannot be exposed to COM, so this member is hidden from COM; the
    ''' IBarcodeResponse array below is the form COM clients can reach, and EditorBrowsable Never
    ''' keeps it out of .NET IntelliSense.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)>
    Property ResultadoCodigoBarras As List(Of IBarcodeResponse)
    <EditorBrowsable(EditorBrowsableState.Never)>
    Property ResultadoCodigoBarrasCOM As IBarcodeResponse()

    Property ResultadoCheque As ICMC7Read

    Property ResultadoAcuseRecibo As AcuseRecibo
    Property LetrasTipoDocumentoMRZ As String
    Property EstaNombreCompletoMRZ As Boolean
    Property NumeroSoporte As String
    Property NumeroSoporteConfianza As Integer
    Property CodigoPaisEmisor As String
    Property CodigoPaisEmisorConfianza As Integer
    Property NacionEmisora As String
    Property ProvinciaEsUnPais As Boolean
    Property Nacionalidad As String

    Property MRZLeidoOCR As String
    Property MRZ As String

    ''' <summary>
    ''' COM has no overloading, so the type library export gives these two distinct names, the later
    ''' one with a numeric suffix; reordering them changes which one a COM client reaches by name.
    ''' </summary>
    Function ToHTML(PathAnverso As String, PathReverso As String, Optional OnlyImages As Boolean = False) As Object
    Function ToHTML() As String

    Sub ExportaraCSV(Path As String)
    Sub SerializaraXML(Path As String)
    Sub DeserializarDesdeXML(Path As String)

    ''' <summary>
    ''' Optional parameter defaults such as EnumCompresion.Ninguna are compiled into each caller, so
    ''' changing a default takes effect only after the callers are rebuilt.
    ''' </summary>
    Function GuardarImagenesComo(sNuevaRutaArchivo As String, eFormatoArchivo As Lorvivex.ImageUtilities.Interfaces.EnumFormatosImagen, Optional eCompresion As Lorvivex.ImageUtilities.Interfaces.EnumCompresion = Lorvivex.ImageUtilities.Interfaces.EnumCompresion.Ninguna) As Resultado
    Function GuardarImagenesComoSeparadas(eFormatoArchivo As Lorvivex.ImageUtilities.Interfaces.EnumFormatosImagen, Optional eCompresion As Lorvivex.ImageUtilities.Interfaces.EnumCompresion = Lorvivex.ImageUtilities.Interfaces.EnumCompresion.Ninguna,
                                          Optional sNuevaRutaAnverso As String = "", Optional sNuevaRutaReverso As String = "", Optional sNuevaRutaFoto As String = "", Optional sNuevaRutaFirma As String = "") As Resultado
    Function GetCaraAbase64Image() As String
    Function GetCaraBbase64Image() As String

    Function GetDocumentInfoInDictionaryObject() As Dictionary(Of String, String)

End Interface
