' Exposes a core identity-document object and a licence checker through public wrapper classes
' with their own member names. ntnIdentityDocument holds a single inner document and forwards
' every property, serialization, export, HTML and image-saving call to it, so all data lives in
' that inner object and the wrapper keeps no copy. The inner document must exist before any member
' is used, and both constructors set it. ntnLicenseStatusChecker asks an
' ntnConsultarEstadoLicencia for licence information and copies four of its fields into a new
' ntnLicenseStatus. ntnLicenseStatus is a plain holder for those values.
Imports Lorvivex.DigiIdentidad.Core.Interfaces
Imports Lorvivex.DigiIdentidad.OMR.Acuses
Imports Lorvivex.BarcodeReader.Interfaces
Imports Lorvivex.CMC7Reader.Interfaces


''' <summary>
''' The Guid attribute fixes the class identifier used by COM interop, so changing it changes the
''' identity that registered clients look up.
''' </summary>
<Runtime.InteropServices.Guid("2B7C5E80-1D4A-4C0F-8949-A5E3ECBAFC27")>
Public Class ntnIdentityDocument
    Implements IntnIdentityDocument

#Region "Constructores"

    ''' <summary>
    ''' This is the only state the wrapper holds. The properties below refer to it as innerDocument,
    ''' which is the same member because Visual Basic names are case-insensitive. Being Friend, it
    ''' can be read or replaced by other code in the assembly, and any wrapper member then acts on
    ''' whatever object it points to.
    ''' </summary>
    Friend Property InnerDocument As Core.IntnDocumentoIdentidad

    ''' <summary>
    ''' The parameterless constructor builds the inner document through ntnFactoria. This gives
    ''' callers that can only use a default constructor a ready wrapper without reaching the core
    ''' types.
    ''' </summary>
    Public Sub New()
        InnerDocument = New ntnFactoria().CrearIntnDocumentoIdentidad()
    End Sub

    ''' <summary>
    ''' Wraps an existing document instead of creating one, so edits made through this wrapper and
    ''' edits made directly on ntndoc act on the same object. A Nothing argument is stored as is,
    ''' and the first member call then throws NullReferenceException.
    ''' </summary>
    Friend Sub New(ntndoc As ntnDocumentoIdentidad)
        InnerDocument = ntndoc
    End Sub

    ''' <summary>
    ''' Declared Narrowing, so under Option Strict the caller must convert explicitly with CType.
    ''' Each conversion builds a new wrapper. Converting the same element twice therefore gives two
    ''' distinct wrappers that share one inner document, so a change through either is visible
    ''' through both.
    ''' </summary>
    Public Shared Narrowing Operator CType(element As ntnDocumentoIdentidad) As ntnIdentityDocument
        Return New ntnIdentityDocument(element)
    End Operator

#End Region

#Region "Serializacion"

    ''' <summary>
    ''' Deserializa el Docuemnto de Identidad de un XML
    ''' </summary>
    ''' <param name="Path"></param>
    ''' <remarks></remarks>
    Public Sub DeSerializeFromXML(Path As String) Implements IntnIdentityDocument.DeSerializeFromXML
        ' Loads into the existing inner object rather than replacing it, so references to this
        ' wrapper stay valid after deserializing. What happens to fields the file does not contain
        ' is decided by DeserializarDesdeXML.
        InnerDocument.DeserializarDesdeXML(Path)
    End Sub

    ''' <summary>
    ''' Serializa el Docuemnto de Identidad en un XML
    ''' </summary>
    ''' <param name="Path"></param>
    ''' <remarks></remarks>
    Public Sub SerializareToXML(Path As String) Implements IntnIdentityDocument.SerializareToXML
        ' Writes the inner document's current values. Whatever was set through the properties
        ' below is what gets serialized.
        InnerDocument.SerializaraXML(Path)
    End Sub

    ''' <summary>
    ''' Exporta los valores del Documento en un archivo CSV
    ''' </summary>
    ''' <param name="Path"></param>
    ''' <remarks></remarks>
    Public Sub ToCSV(Path As String) Implements IntnIdentityDocument.ToCSV
        ' Export goes through the inner ExportaraCSV, so column layout and handling of empty
        ' fields are defined there, not here.
        InnerDocument.ExportaraCSV(Path)
    End Sub

#End Region

#Region "Acciones"

    ''' <summary>
    ''' Devuelve los valores del Documento en formato HTML
    ''' </summary>
    ''' <remarks></remarks>
    Public Function ToHTML() As String Implements IntnIdentityDocument.ToHTML
        ' This overload returns the inner document's HTML as a String. The other overload takes
        ' image paths and returns Object, which is whatever the inner call returns.
        Return InnerDocument.ToHTML()
    End Function

    ''' <summary>
    ''' Genera un HTML con las imágenes y taba de resultados de un documento de identidad con las imágenes indicadas
    ''' </summary>
    ''' <param name="PathObserve"></param>
    ''' <param name="PathReverse"></param>
    ''' <param name="OnlyImages"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ToHTML(PathObserve As String, PathReverse As String, Optional OnlyImages As Boolean = False) As Object Implements IntnIdentityDocument.ToHTML
        ' OnlyImages defaults to False. The three arguments are forwarded unchanged, so paths are
        ' not checked here and a bad path surfaces from the inner method.
        Return InnerDocument.ToHTML(PathObserve, PathReverse, OnlyImages)
    End Function
#End Region

#Region "Propiedades"

    ''' <summary>
    ''' Each property below is a pass-through. The getter returns the matching inner member and the
    ''' setter writes it, with no validation, trimming, conversion or caching, so Nothing, empty
    ''' text and any integer reach the inner document unchanged.
    ''' </summary>
    Public Property Address As String Implements IntnIdentityDocument.Address
        Get
            Return innerDocument.Domicilio
        End Get
        Set(value As String)
            innerDocument.Domicilio = value
        End Set
    End Property

    ''' <summary>
    ''' Each XConfidence integer sits beside its value property, but nothing here links the pair.
    ''' Setting Address leaves AddressConfidence as it was, so callers that overwrite a value must
    ''' set its confidence themselves if it should change.
    ''' </summary>
    Public Property AddressConfidence As Integer Implements IntnIdentityDocument.AddressConfidence
        Get
            Return innerDocument.DomicilioConfianza
        End Get
        Set(value As Integer)
            innerDocument.DomicilioConfianza = value
        End Set
    End Property

    Public Property ReceiptAcknowledgementResult As AcuseRecibo Implements IntnIdentityDocument.ReceiptAcknowledgementResult
        Get
            Return innerDocument.ResultadoAcuseRecibo
        End Get
        Set(value As AcuseRecibo)
            innerDocument.ResultadoAcuseRecibo = value
        End Set
    End Property

    ''' <summary>
    ''' BarcodeResult and BarcodeResultsCOM map to two different inner members,
    ''' ResultadoCodigoBarras and ResultadoCodigoBarrasCOM. This wrapper does not keep the list and
    ''' the array in step, so setting one does not change the other here.
    ''' </summary>
    Public Property BarcodeResult As List(Of IBarcodeResponse) Implements IntnIdentityDocument.BarcodeResult
        Get
            Return innerDocument.ResultadoCodigoBarras
        End Get
        Set(value As List(Of IBarcodeResponse))
            innerDocument.ResultadoCodigoBarras = value
        End Set
    End Property

    ''' <summary>
    ''' Holds a CMC7 read result as ICMC7Read and forwards it to ResultadoCheque without inspecting
    ''' it.
    ''' </summary>
    Public Property BankCheckResult As ICMC7Read Implements IntnIdentityDocument.BankCheckResult
        Get
            Return innerDocument.ResultadoCheque
        End Get
        Set(value As ICMC7Read)
            innerDocument.ResultadoCheque = value
        End Set
    End Property

    Public Property BarcodeResultsCOM As IBarcodeResponse() Implements IntnIdentityDocument.BarcodeResultsCOM
        Get
            Return innerDocument.ResultadoCodigoBarrasCOM
        End Get
        Set(value As IBarcodeResponse())
            innerDocument.ResultadoCodigoBarrasCOM = value
        End Set
    End Property

    ''' <summary>
    ''' Dates are Strings on this class, so no parsing or format check happens here. A value such as
    ''' "31/12/1990" is stored exactly as given.
    ''' </summary>
    Public Property Birthday As String Implements IntnIdentityDocument.Birthday
        Get
            Return innerDocument.FechaNacimiento
        End Get
        Set(value As String)
            innerDocument.FechaNacimiento = value
        End Set
    End Property

    Public Property BirthdayConfidence As Integer Implements IntnIdentityDocument.BirthdayConfidence
        Get
            Return innerDocument.FechaNacimientoConfianza
        End Get
        Set(value As Integer)
            innerDocument.FechaNacimientoConfianza = value
        End Set
    End Property

    ''' <summary>
    ''' Maps to FechaNacimientoCaraA, a member separate from FechaNacimiento behind Birthday.
    ''' Throughout this class Observe maps to CaraA or Anverso and Reverse maps to CaraB or Reverso.
    ''' </summary>
    Public Property BirthdayInObserve As String Implements IntnIdentityDocument.BirthdayInObserve
        Get
            Return innerDocument.FechaNacimientoCaraA
        End Get
        Set(value As String)
            innerDocument.FechaNacimientoCaraA = value
        End Set
    End Property

    Public Property Birthplace As String Implements IntnIdentityDocument.Birthplace
        Get
            Return innerDocument.LugarNacimiento
        End Get
        Set(value As String)
            innerDocument.LugarNacimiento = value
        End Set
    End Property

    Public Property BirthplaceConfidence As Integer Implements IntnIdentityDocument.BirthplaceConfidence
        Get
            Return innerDocument.LugarNacimientoConfianza
        End Get
        Set(value As Integer)
            innerDocument.LugarNacimientoConfianza = value
        End Set
    End Property

    ''' <summary>
    ''' A separate Boolean on the inner document. Setting BirthState does not change it, and it does
    ''' not change BirthState.
    ''' </summary>
    Public Property BirthPlaceIsANation As Boolean Implements IntnIdentityDocument.BirthPlaceIsANation
        Get
            Return innerDocument.ProvinciaNacimientoEsUnPais
        End Get
        Set(value As Boolean)
            innerDocument.ProvinciaNacimientoEsUnPais = value
        End Set
    End Property

    Public Property BirthState As String Implements IntnIdentityDocument.BirthState
        Get
            Return innerDocument.ProvinciaNacimiento
        End Get
        Set(value As String)
            innerDocument.ProvinciaNacimiento = value
        End Set
    End Property

    Public Property BirthStateConfidence As Integer Implements IntnIdentityDocument.BirthStateConfidence
        Get
            Return innerDocument.ProvinciaNacimientoConfianza
        End Get
        Set(value As Integer)
            innerDocument.ProvinciaNacimientoConfianza = value
        End Set
    End Property

    ''' <summary>
    ''' A String here, while ntnLicenseStatus.CaducityDate below is a Date. The two are unrelated
    ''' values.
    ''' </summary>
    Public Property CaducityDate As String Implements IntnIdentityDocument.CaducityDate
        Get
            Return innerDocument.FechaCaducidad
        End Get
        Set(value As String)
            innerDocument.FechaCaducidad = value
        End Set
    End Property

    Public Property CaducityDateConfidence As Integer Implements IntnIdentityDocument.CaducityDateConfidence
        Get
            Return innerDocument.FechaCaducidadConfianza
        End Get
        Set(value As Integer)
            innerDocument.FechaCaducidadConfianza = value
        End Set
    End Property

    Public Property DateOfIssue As String Implements IntnIdentityDocument.DateOfIssue
        Get
            Return innerDocument.FechaExpedicion
        End Get
        Set(value As String)
            innerDocument.FechaExpedicion = value
        End Set
    End Property

    Public Property DateOfIssueConfidence As Integer Implements IntnIdentityDocument.DateOfIssueConfidence
        Get
            Return innerDocument.FechaExpedicionConfianza
        End Get
        Set(value As Integer)
            innerDocument.FechaExpedicionConfianza = value
        End Set
    End Property

    Public Property DocumentNumber As String Implements IntnIdentityDocument.DocumentNumber
        Get
            Return innerDocument.NumeroDocumento
        End Get
        Set(value As String)
            innerDocument.NumeroDocumento = value
        End Set
    End Property

    Public Property DocumentNumberconfidence As Integer Implements IntnIdentityDocument.DocumentNumberconfidence
        Get
            Return innerDocument.NumeroDocumentoConfianza
        End Get
        Set(value As Integer)
            innerDocument.NumeroDocumentoConfianza = value
        End Set
    End Property

    ''' <summary>
    ''' DocumentType, ObserveDocumentType and ReverseDocumentType are three independent inner
    ''' members. The first uses EnumDocumentType and the side properties use EnumDocumentSideType,
    ''' and none is derived from the others here.
    ''' </summary>
    Public Property DocumentType As EnumDocumentType Implements IntnIdentityDocument.DocumentType
        Get
            Return innerDocument.TipoDeDocumento
        End Get
        Set(value As EnumDocumentType)
            innerDocument.TipoDeDocumento = value
        End Set
    End Property

    Public Property FirstSurname As String Implements IntnIdentityDocument.FirstSurname
        Get
            Return innerDocument.NombreApellidoPrimero
        End Get
        Set(value As String)
            innerDocument.NombreApellidoPrimero = value
        End Set
    End Property

    ''' <summary>
    ''' Each Bis property maps to its own inner member, such as NombreApellidoPrimeroBis. It has no
    ''' confidence partner and is not tied to the main surname value.
    ''' </summary>
    Public Property FirstSurnameBis As String Implements IntnIdentityDocument.FirstSurnameBis
        Get
            Return innerDocument.NombreApellidoPrimeroBis
        End Get
        Set(value As String)
            innerDocument.NombreApellidoPrimeroBis = value
        End Set
    End Property

    Public Property FirstSurnameConfidence As Integer Implements IntnIdentityDocument.FirstSurnameConfidence
        Get
            Return innerDocument.NombreApellidoPrimeroConfianza
        End Get
        Set(value As Integer)
            innerDocument.NombreApellidoPrimeroConfianza = value
        End Set
    End Property

    Public Property Gender As EnumGender Implements IntnIdentityDocument.Gender
        Get
            Return innerDocument.Sexo
        End Get
        Set(value As EnumGender)
            innerDocument.Sexo = value
        End Set
    End Property

    Public Property GenderConfidence As Integer Implements IntnIdentityDocument.GenderConfidence
        Get
            Return innerDocument.SexoConfianza
        End Get
        Set(value As Integer)
            innerDocument.SexoConfianza = value
        End Set
    End Property

    Public Property Name As String Implements IntnIdentityDocument.Name
        Get
            Return innerDocument.NombrePropio
        End Get
        Set(value As String)
            innerDocument.NombrePropio = value
        End Set
    End Property

    Public Property NameBis As String Implements IntnIdentityDocument.NameBis
        Get
            Return innerDocument.NombrePropioBis
        End Get
        Set(value As String)
            innerDocument.NombrePropioBis = value
        End Set
    End Property

    Public Property NameConfidence As Integer Implements IntnIdentityDocument.NameConfidence
        Get
            Return innerDocument.NombrePropioConfianza
        End Get
        Set(value As Integer)
            innerDocument.NombrePropioConfianza = value
        End Set
    End Property

    Public Property Nation As String Implements IntnIdentityDocument.Nation
        Get
            Return innerDocument.Nacion
        End Get
        Set(value As String)
            innerDocument.Nacion = value
        End Set
    End Property

    ''' <summary>
    ''' NationTrigram maps to CodigoPais, which is separate from IssuingCountryCode
    ''' (CodigoPaisEmisor) further below. Neither the three-character length nor the content is
    ''' checked.
    ''' </summary>
    Public Property NationTrigram As String Implements IntnIdentityDocument.NationTrigram
        Get
            Return innerDocument.CodigoPais
        End Get
        Set(value As String)
            innerDocument.CodigoPais = value
        End Set
    End Property

    Public Property NationTrigramConfidence As Integer Implements IntnIdentityDocument.NationTrigramConfidence
        Get
            Return innerDocument.CodigoPaisConfianza
        End Get
        Set(value As Integer)
            innerDocument.CodigoPaisConfianza = value
        End Set
    End Property

    Public Property Notes As String Implements IntnIdentityDocument.Notes
        Get
            Return innerDocument.Observaciones
        End Get
        Set(value As String)
            innerDocument.Observaciones = value
        End Set
    End Property

    Public Property ObserveDocumentType As EnumDocumentSideType Implements IntnIdentityDocument.ObserveDocumentType
        Get
            Return innerDocument.TipoDeDocumentoAnverso
        End Get
        Set(value As EnumDocumentSideType)
            innerDocument.TipoDeDocumentoAnverso = value
        End Set
    End Property

    ''' <summary>
    ''' Image paths are plain Strings. This wrapper does not check that the files exist when the
    ''' paths are set.
    ''' </summary>
    Public Property ObserveImagePath As String Implements IntnIdentityDocument.ObserveImagePath
        Get
            Return innerDocument.RutaImagenAnverso
        End Get
        Set(value As String)
            innerDocument.RutaImagenAnverso = value
        End Set
    End Property

    ''' <summary>
    ''' Maps to the inner OcrB member.
    ''' </summary>
    Public Property OcrReverse As String Implements IntnIdentityDocument.OcrReverse
        Get
            Return innerDocument.OcrB
        End Get
        Set(value As String)
            innerDocument.OcrB = value
        End Set
    End Property

    ''' <summary>
    ''' Maps to NumOrden with no range check, so zero and negative values are accepted.
    ''' </summary>
    Public Property Order As Integer Implements IntnIdentityDocument.Order
        Get
            Return innerDocument.NumOrden
        End Get
        Set(value As Integer)
            innerDocument.NumOrden = value
        End Set
    End Property

    Public Property ParentsNames As String Implements IntnIdentityDocument.ParentsNames
        Get
            Return innerDocument.NombrePadres
        End Get
        Set(value As String)
            innerDocument.NombrePadres = value
        End Set
    End Property

    Public Property ParentsNamesConfidence As Integer Implements IntnIdentityDocument.ParentsNamesConfidence
        Get
            Return innerDocument.NombrePadresConfianza
        End Get
        Set(value As Integer)
            innerDocument.NombrePadresConfianza = value
        End Set
    End Property

    Public Property PictureImagePath As String Implements IntnIdentityDocument.PictureImagePath
        Get
            Return innerDocument.RutaImagenFoto
        End Get
        Set(value As String)
            innerDocument.RutaImagenFoto = value
        End Set
    End Property

    Public Property ReverseDocumentType As EnumDocumentSideType Implements IntnIdentityDocument.ReverseDocumentType
        Get
            Return innerDocument.TipoDeDocumentoReverso
        End Get
        Set(value As EnumDocumentSideType)
            innerDocument.TipoDeDocumentoReverso = value
        End Set
    End Property

    Public Property ReverseImagePath As String Implements IntnIdentityDocument.ReverseImagePath
        Get
            Return innerDocument.RutaImagenReverso
        End Get
        Set(value As String)
            innerDocument.RutaImagenReverso = value
        End Set
    End Property

    ''' <summary>
    ''' Rotations are stored as given without normalising. A value such as 450 is not reduced to 90
    ''' here.
    ''' </summary>
    Public Property RotationObserve As Integer Implements IntnIdentityDocument.RotationObserve
        Get
            Return innerDocument.RotacionCaraA
        End Get
        Set(value As Integer)
            innerDocument.RotacionCaraA = value
        End Set
    End Property

    Public Property RotationReverse As Integer Implements IntnIdentityDocument.RotationReverse
        Get
            Return innerDocument.RotacionCaraB
        End Get
        Set(value As Integer)
            innerDocument.RotacionCaraB = value
        End Set
    End Property

    Public Property SecondSurname As String Implements IntnIdentityDocument.SecondSurname
        Get
            Return innerDocument.NombreApellidoSegundo
        End Get
        Set(value As String)
            innerDocument.NombreApellidoSegundo = value
        End Set
    End Property

    Public Property SecondSurnameBis As String Implements IntnIdentityDocument.SecondSurnameBis
        Get
            Return innerDocument.NombreApellidoSegundoBis
        End Get
        Set(value As String)
            innerDocument.NombreApellidoSegundoBis = value
        End Set
    End Property

    Public Property SecondSurnameConfidence As Integer Implements IntnIdentityDocument.SecondSurnameConfidence
        Get
            Return innerDocument.NombreApellidoSegundoConfianza
        End Get
        Set(value As Integer)
            innerDocument.NombreApellidoSegundoConfianza = value
        End Set
    End Property

    Public Property SignatureImagePath As String Implements IntnIdentityDocument.SignatureImagePath
        Get
            Return innerDocument.RutaImagenFirma
        End Get
        Set(value As String)
            innerDocument.RutaImagenFirma = value
        End Set
    End Property

    Public Property State As String Implements IntnIdentityDocument.State
        Get
            Return innerDocument.Provincia
        End Get
        Set(value As String)
            innerDocument.Provincia = value
        End Set
    End Property

    Public Property StateConfidence As Integer Implements IntnIdentityDocument.StateConfidence
        Get
            Return innerDocument.ProvinciaConfianza
        End Get
        Set(value As Integer)
            innerDocument.ProvinciaConfianza = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this only writes CarasAlternadas. It does not swap any image paths, rotations or
    ''' side types on this wrapper.
    ''' </summary>
    Public Property SwitchedSides As Boolean Implements IntnIdentityDocument.SwitchedSides
        Get
            Return innerDocument.CarasAlternadas
        End Get
        Set(value As Boolean)
            innerDocument.CarasAlternadas = value
        End Set
    End Property

    Public Property Town As String Implements IntnIdentityDocument.Town
        Get
            Return innerDocument.Localidad
        End Get
        Set(value As String)
            innerDocument.Localidad = value
        End Set
    End Property

    Public Property TownConfidence As Integer Implements IntnIdentityDocument.TownConfidence
        Get
            Return innerDocument.LocalidadConfianza
        End Get
        Set(value As Integer)
            innerDocument.LocalidadConfianza = value
        End Set
    End Property

    ''' <summary>
    ''' MRZ letters are forwarded as text with no length or character check.
    ''' </summary>
    Public Property MRZDocumentTypeLetters As String Implements IntnIdentityDocument.MRZDocumentTypeLetters
        Get
            Return innerDocument.LetrasTipoDocumentoMRZ
        End Get
        Set(value As String)
            innerDocument.LetrasTipoDocumentoMRZ = value
        End Set
    End Property

    ''' <summary>
    ''' An independent flag. It is not computed from the name properties here.
    ''' </summary>
    Public Property IsCompleteNameInMRZ As Boolean Implements IntnIdentityDocument.IsCompleteNameInMRZ
        Get
            Return innerDocument.EstaNombreCompletoMRZ
        End Get
        Set(value As Boolean)
            innerDocument.EstaNombreCompletoMRZ = value
        End Set
    End Property

    ''' <summary>
    ''' Maps to NumeroSoporte, with its confidence in the next property.
    ''' </summary>
    Public Property SupportNumber As String Implements IntnIdentityDocument.SupportNumber
        Get
            Return innerDocument.NumeroSoporte
        End Get
        Set(value As String)
            innerDocument.NumeroSoporte = value
        End Set
    End Property

    Public Property SupportNumberConfidence As Integer Implements IntnIdentityDocument.SupportNumberConfidence
        Get
            Return innerDocument.NumeroSoporteConfianza
        End Get
        Set(value As Integer)
            innerDocument.NumeroSoporteConfianza = value
        End Set
    End Property

    Public Property IssuingCountryCode As String Implements IntnIdentityDocument.IssuingCountryCode
        Get
            Return innerDocument.CodigoPaisEmisor
        End Get
        Set(value As String)
            innerDocument.CodigoPaisEmisor = value
        End Set
    End Property

    Public Property IssuingCountryCodeConfidence As Integer Implements IntnIdentityDocument.IssuingCountryCodeConfidence
        Get
            Return innerDocument.CodigoPaisEmisorConfianza
        End Get
        Set(value As Integer)
            innerDocument.CodigoPaisEmisorConfianza = value
        End Set
    End Property

    ''' <summary>
    ''' IssuingNation has no confidence partner in this class, unlike IssuingCountryCode just above.
    ''' </summary>
    Public Property IssuingNation As String Implements IntnIdentityDocument.IssuingNation
        Get
            Return innerDocument.NacionEmisora
        End Get
        Set(value As String)
            innerDocument.NacionEmisora = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Wraps whatever GuardarImagenesComo returns in a new Result, so each call yields a fresh
    ''' IResult. CompressionLevel defaults to EnumCompression.None when omitted.
    ''' </summary>
    Public Function SaveImagesAs(NewPath As String, ImageFormat As EnumImageFormats, Optional CompressionLevel As EnumCompression = EnumCompression.None) As IResult Implements IntnIdentityDocument.SaveImagesAs
        Return New Result(InnerDocument.GuardarImagenesComo(NewPath, ImageFormat, CompressionLevel))
    End Function

    ''' <summary>
    ''' All four path arguments are optional and are forwarded with their declared defaults when
    ''' omitted. Which images are written for those defaults is decided by
    ''' GuardarImagenesComoSeparadas, not here. As in SaveImagesAs, the outcome is wrapped in a new
    ''' Result.
    ''' </summary>
    Public Function SaveImagesIndividuallyAs(ImageFormat As EnumImageFormats, Optional CompressionLevel As EnumCompression = EnumCompression.None, Optional NewPathObserve As String = "", Optional NewPathReverse As String = "", Optional NewPathImagePicture As String = "", Optional NewPathImageSignature As String = "") As IResult Implements IntnIdentityDocument.SaveImagesIndividuallyAs
        Return New Result(InnerDocument.GuardarImagenesComoSeparadas(ImageFormat, CompressionLevel, NewPathObserve, NewPathReverse, NewPathImagePicture, NewPathImageSignature))
    End Function
End Class

''' <summary>
''' Fixes the COM class identifier of the checker, in the same way as the attribute on the document
''' class.
''' </summary>
<Runtime.InteropServices.Guid("626F89E9-58E7-44B6-9081-67552319D616")>
Public Class ntnLicenseStatusChecker
    Implements IntnLicenseStatusChecker

    ''' <summary>
    ''' One ntnConsultarEstadoLicencia per checker, created in the constructor and shared by both
    ''' methods, so any state it keeps between calls carries over from one method to the other.
    ''' </summary>
    Dim WithEvents _Checker As ntnConsultarEstadoLicencia

    Public Sub New()
        _Checker = New ntnConsultarEstadoLicencia
    End Sub

    ''' <summary>
    ''' Uses Checkear, which asks the licence agent first, whereas JustCheck uses Consultar, which
    ''' only reads the stored state; only the inner call differs. If the inner call returns
    ''' Nothing, building the status throws NullReferenceException.
    ''' </summary>
    Public Function CheckAndAskForLicenseIfNeeded() As IntnLicenseStatus Implements IntnLicenseStatusChecker.CheckAndAskForLicenseIfNeeded
        Dim val As IntnInformacionLicencia
        val = _Checker.Checkear()
        ' Copies four fields into a new ntnLicenseStatus: FechaCaducidad to CaducityDate,
        ' PermisoEjecutar to CanExecute, TextoParaIntegrador to IntegratorMessage and EsDemo to
        ' IsDemoVersion. The result is a snapshot, so a licence change after this call is not
        ' reflected until the method is called again.
        Return New ntnLicenseStatus With {.CaducityDate = val.FechaCaducidad, .CanExecute = val.PermisoEjecutar, .IntegratorMessage = val.TextoParaIntegrador, .IsDemoVersion = val.EsDemo}
    End Function

    Public Function JustCheck() As IntnLicenseStatus Implements IntnLicenseStatusChecker.JustCheck
        Dim val As IntnInformacionLicencia
        ' Same mapping as CheckAndAskForLicenseIfNeeded, with the same NullReferenceException
        ' if Consultar returns Nothing.
        val = _Checker.Consultar()
        Return New ntnLicenseStatus With {.CaducityDate = val.FechaCaducidad, .CanExecute = val.PermisoEjecutar, .IntegratorMessage = val.TextoParaIntegrador, .IsDemoVersion = val.EsDemo}
    End Function
End Class


''' <summary>
''' A data holder whose four properties can all be read and written by callers. One created without
''' an initializer has CaducityDate #1/1/0001#, CanExecute False, IntegratorMessage Nothing and
''' IsDemoVersion False.
''' </summary>
<Runtime.InteropServices.Guid("E5413CE3-49B9-4A60-B441-4DBEF730D782")>
Public Class ntnLicenseStatus
    Implements IntnLicenseStatus

    ''' <summary>
    ''' A Date rather than a String, so when it is set from FechaCaducidad with Option Strict On,
    ''' that source must already be a Date or convert to one implicitly.
    ''' </summary>
    Public Property CaducityDate As Date Implements IntnLicenseStatus.CaducityDate
    Public Property CanExecute As Boolean Implements IntnLicenseStatus.CanExecute
    Public Property IntegratorMessage As String Implements IntnLicenseStatus.IntegratorMessage
    Public Property IsDemoVersion As Boolean Implements IntnLicenseStatus.IsDemoVersion
End Class
