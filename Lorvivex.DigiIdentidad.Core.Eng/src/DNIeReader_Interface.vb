' Exposes an inner document-processing engine (IProcesar) to COM callers through English-named
' types with fixed Guid identities, plus the enums those callers exchange with it. ntnProcess
' keeps no settings of its own: every property reads or writes the inner object, converting image
' zones and identity documents between the inner and public models on the way. Each processing
' call returns the inner result copied into a Result, whose Text falls back to a shared message
' table. The constructors attach the inner events before any processing can start, so progress and
' completion reach the public ProcessStarted, ElementProcessed and ProcessFinished events.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
''' <summary>
''' Declares a named item with a string state and an Object-typed CompareTo; nothing here fixes the
''' ordering, so each implementer decides how to handle other types and what the integer sign means.
''' </summary>
<Guid("C30BE14D-7AA2-4107-8285-BC876EA121AE")> _
Public Interface ICapitalState

#Region "Properties"

    Property Name() As String
    Property State() As String

#End Region

#Region "Methods"

    Function CompareTo(ByVal obj As Object) As Integer

#End Region

End Interface

''' <summary>
''' Forwards every member to one inner IProcesar and translates between inner and public types; the
''' wrapper holds no copy of any setting.
''' </summary>
<Guid("AE2F1F98-5B1E-4364-82CA-3FD9BF505B11")> _
Public Class ntnProcess
    Implements IntnProcess


#Region "Private variables"

    ''' <summary>
    ''' The only state of the wrapper. It is assigned once in a constructor, and every property,
    ''' method and event relay below goes through it.
    ''' </summary>
    Dim _innerProcess As IProcesar

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Default constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' A factory creates the inner processor, so public callers never see the inner types.
        Me.innerProcess = New ntnFactoria().CrearIProcesar

        ' These handlers must be attached before any Process call. Without them the inner events
        ' have no listener and the public events never fire. The class attaches them but never
        ' removes them, so the inner object keeps this wrapper reachable.
        AddHandler Me.innerProcess.ElementoProcesado, AddressOf ProcessedElement
        AddHandler Me.innerProcess.ProcesoCompletado, AddressOf ProcessCompleted
        AddHandler Me.innerProcess.ProcesoIniciado, AddressOf ProcessStart
    End Sub

    ''' <summary>
    ''' Internal constructor
    ''' </summary>
    ''' <param name="Process"></param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal Process As IProcesar)
        ' Wraps an inner processor the caller already has. It gets the same event wiring, and
        ' because properties write straight through, settings are shared with anyone else holding
        ' that inner object.
        Me.innerProcess = Process

        AddHandler Me.innerProcess.ElementoProcesado, AddressOf ProcessedElement
        AddHandler Me.innerProcess.ProcesoCompletado, AddressOf ProcessCompleted
        AddHandler Me.innerProcess.ProcesoIniciado, AddressOf ProcessStart
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Private accessor over the field, used everywhere instead of the field itself.
    ''' </summary>
    Private Property innerProcess As IProcesar
        Get
            Return _innerProcess
        End Get
        Set(ByVal value As IProcesar)
            _innerProcess = value
        End Set
    End Property

#Region "Inherited"

    ''' <summary>
    ''' The setter copies the four values into a fresh ZonaImagen, renaming Height to Alto, Top to
    ''' Arriba, Left to Izda and Width to Ancho. For example, Top 10, Left 20, Width 300, Height 200
    ''' become Arriba 10, Izda 20, Ancho 300, Alto 200. The inner process never keeps the caller's
    ''' object.
    ''' </summary>
    Public Property AssignImageZone_Observe() As Eng.ImageZone Implements IntnProcess.AssignImageZone_Observe
        Get
            Return Me.innerProcess.AsignarZonaImagen_Anverso
        End Get
        Set(ByVal value As Eng.ImageZone)
            Me.innerProcess.AsignarZonaImagen_Anverso = New ZonaImagen With {.Alto = value.Height, _
                                                                             .Arriba = value.Top, _
                                                                             .Izda = value.Left, _
                                                                             .Ancho = value.Width}
        End Set
    End Property

    ''' <summary>
    ''' Same mapping as the observe zone, applied to the reverse side.
    ''' </summary>
    Public Property AssignImageZone_Reverse() As Eng.ImageZone Implements IntnProcess.AssignImageZone_Reverse
        Get
            Return Me.innerProcess.AsignarZonaImagen_Reverso
        End Get
        Set(ByVal value As Eng.ImageZone)
            Me.innerProcess.AsignarZonaImagen_Reverso = New ZonaImagen With {.Alto = value.Height, _
                                                                             .Arriba = value.Top, _
                                                                             .Izda = value.Left, _
                                                                             .Ancho = value.Width}
        End Set
    End Property

    ''' <summary>
    ''' Hands the caller's worker object to the inner process unchanged, so it is the same instance
    ''' the inner code uses.
    ''' </summary>
    Public Property BackgroundWorker() As BackgroundWorker Implements IntnProcess.BackgroundWorker
        Get
            Return Me.innerProcess.sBackgroundWorker
        End Get
        Set(ByVal value As BackgroundWorker)
            Me.innerProcess.sBackgroundWorker = value
        End Set
    End Property

    ''' <summary>
    ''' This and the plain flag, path and number properties below store nothing locally. A value
    ''' read back is whatever the inner process currently holds.
    ''' </summary>
    Public Property ObtainOnlyData() As Boolean Implements IntnProcess.ObtainOnlyData
        Get
            Return Me.innerProcess.ObtenerSoloDatos
        End Get
        Set(ByVal value As Boolean)
            Me.innerProcess.ObtenerSoloDatos = value
        End Set
    End Property

    Public Property ObtainPicture() As Boolean Implements IntnProcess.ObtainPicture
        Get
            Return Me.innerProcess.ObtenerFoto
        End Get
        Set(ByVal value As Boolean)
            Me.innerProcess.ObtenerFoto = value
        End Set
    End Property

    Public Property ObtainSignature() As Boolean Implements IntnProcess.ObtainSignature
        Get
            Return Me.innerProcess.ObtenerFirma
        End Get
        Set(ByVal value As Boolean)
            Me.innerProcess.ObtenerFirma = value
        End Set
    End Property

    ''' <summary>
    ''' Each read wraps the inner document in a new ntnIdentityDocument. Two reads return different
    ''' wrapper objects over the same inner document, so compare contents rather than references.
    ''' </summary>
    Public Property ProcessedDocument() As Eng.IntnIdentityDocument Implements IntnProcess.ProcessedDocument
        Get

            If IsNothing(Me.innerProcess.DocumentoProcesado) Then
                Return Nothing
            Else
                Dim DocumentoProcesado As IntnDocumentoIdentidad = Me.innerProcess.DocumentoProcesado
                Return New ntnIdentityDocument(DocumentoProcesado)
            End If

        End Get
        Set(ByVal value As Eng.IntnIdentityDocument)
            ' Nothing clears the inner document rather than reaching the cast below.
            If IsNothing(value) Then
                Me.innerProcess.DocumentoProcesado = Nothing
                Exit Property
            End If
            ' Only ntnIdentityDocument instances can be assigned. Any other IntnIdentityDocument
            ' implementation throws InvalidCastException here, because the inner process needs the
            ' wrapped inner document.
            Me.innerProcess.DocumentoProcesado = DirectCast(value, ntnIdentityDocument).InnerDocument
        End Set
    End Property

    ''' <summary>
    ''' Builds a fresh list of wrappers on every read. Adding to or removing from the returned list
    ''' does not change the inner process; the list has to be assigned back through the setter.
    ''' </summary>
    Public Property ProcessedDocuments() As System.Collections.Generic.List(Of Eng.IntnIdentityDocument) Implements IntnProcess.ProcessedDocuments
        Get
            If IsNothing(Me.innerProcess.DocumentosProcesados) Then
                Return Nothing
            Else
                Dim ListProcessedDocuments As New List(Of IntnIdentityDocument)
                ' ForEach walks the inner list in order, so the public list keeps the inner
                ' ordering one for one.
                Me.innerProcess.DocumentosProcesados.ForEach( _
                    Sub(_document As IntnDocumentoIdentidad)
                        ListProcessedDocuments.Add(New ntnIdentityDocument(_document))
                    End Sub)

                Return ListProcessedDocuments
            End If

        End Get
        Set(ByVal value As List(Of Eng.IntnIdentityDocument))
            ' A Nothing list clears the inner collection instead of installing an empty one.
            If IsNothing(value) Then
                Me.innerProcess.DocumentosProcesados = Nothing
                Exit Property
            End If

            ' A new inner list is built, so later changes to the caller's list do not reach the
            ' inner process.
            Dim ListProcessedDocuments As New List(Of IntnDocumentoIdentidad)
            ' Every element must be an ntnIdentityDocument, or the cast throws. A Nothing element
            ' passes the cast but fails when InnerDocument is read, and in both cases the inner
            ' list is left unchanged because the assignment comes after the loop.
            For Each _document In value
                ListProcessedDocuments.Add(DirectCast(_document, ntnIdentityDocument).InnerDocument)
            Next

            Me.innerProcess.DocumentosProcesados = ListProcessedDocuments
        End Set
    End Property

    ''' <summary>
    ''' Goes through ProcessedDocuments, so each read builds both a wrapper list and an array.
    ''' Assigning array elements changes only that copy.
    ''' </summary>
    Public Property ProcessedDocumentsArray() As Eng.IntnIdentityDocument() Implements IntnProcess.ProcessedDocumentsArray
        Get
            If IsNothing(Me.ProcessedDocuments) Then
                Return Nothing
            Else
                Return Me.ProcessedDocuments.ToArray
            End If

        End Get
        Set(ByVal value() As Eng.IntnIdentityDocument)
            ' Converts to a list and reuses the list setter's casting rules. Nothing is not turned
            ' into clearing here, because ToList throws ArgumentNullException on a Nothing source.
            Me.ProcessedDocuments = value.ToList
        End Set
    End Property

    ''' <summary>
    ''' Folder read by the folder-based processing run, passed through unchanged.
    ''' </summary>
    Public Property ProcessSourcePath() As String Implements IntnProcess.ProcessSourcePath
        Get
            Return Me.innerProcess.ProcesarRutaCarpetaOriginales
        End Get
        Set(ByVal value As String)
            Me.innerProcess.ProcesarRutaCarpetaOriginales = value
        End Set
    End Property

    ''' <summary>
    ''' Document type handed to the inner process as is, including Unknown (-1).
    ''' </summary>
    Public Property ProcessSpecificDocumentType() As Eng.EnumDocumentType Implements IntnProcess.ProcessSpecificDocumentType
        Get
            Return Me.innerProcess.ProcesarTipoDocEspecifico
        End Get
        Set(ByVal value As Eng.EnumDocumentType)
            Me.innerProcess.ProcesarTipoDocEspecifico = value
        End Set
    End Property

    Public Property ReadOnlyICAOData() As Boolean Implements IntnProcess.ReadOnlyICAOData
        Get
            Return Me.innerProcess.LeerSoloICAO
        End Get
        Set(ByVal value As Boolean)
            Me.innerProcess.LeerSoloICAO = value
        End Set
    End Property

    Public Property ScannerCropByDocumentSize() As Boolean Implements IntnProcess.ScannerCropByDocumentSize
        Get
            Return Me.innerProcess.EscanerRecortePorTamano
        End Get
        Set(ByVal value As Boolean)
            Me.innerProcess.EscanerRecortePorTamano = value
        End Set
    End Property

    ''' <summary>
    ''' The integer goes to the inner process untouched; no range or unit is checked here.
    ''' </summary>
    Public Property ScannerFlatBedDelay() As Integer Implements IntnProcess.ScannerFlatBedDelay
        Get
            Return Me.innerProcess.EscanerRetardoCamaPlana
        End Get
        Set(ByVal value As Integer)
            Me.innerProcess.EscanerRetardoCamaPlana = value
        End Set
    End Property

    Public Property ScannerGetOnlyOneSide() As Boolean Implements IntnProcess.ScannerGetOnlyOneSide
        Get
            Return Me.innerProcess.EscanerObtenerSoloUnaCara
        End Get
        Set(ByVal value As Boolean)
            Me.innerProcess.EscanerObtenerSoloUnaCara = value
        End Set
    End Property

    ''' <summary>
    ''' Observe-side counterpart of ScannerGetOnlyOneSide, stored under its own inner property.
    ''' </summary>
    Public Property ScannerGetOnlyOneSide_Observe() As Boolean Implements IntnProcess.ScannerGetOnlyOneSide_Observe
        Get
            Return Me.innerProcess.EscanerObtenerSoloUnaCaraAnverso
        End Get
        Set(ByVal value As Boolean)
            Me.innerProcess.EscanerObtenerSoloUnaCaraAnverso = value
        End Set
    End Property

    ''' <summary>
    ''' Document count passed straight through; zero or negative values are not rejected here.
    ''' </summary>
    Public Property ScannerHowManyDocumentsToProcess() As Integer Implements IntnProcess.ScannerHowManyDocumentsToProcess
        Get
            Return Me.innerProcess.EscanerNumeroDocumentosAProcesar
        End Get
        Set(ByVal value As Integer)
            Me.innerProcess.EscanerNumeroDocumentosAProcesar = value
        End Set
    End Property

    Public Property ScannerImageColor() As Eng.EnumImageColor Implements IntnProcess.ScannerImageColor
        Get
            Return Me.innerProcess.EscanerColorImagen
        End Get
        Set(ByVal value As Eng.EnumImageColor)
            Me.innerProcess.EscanerColorImagen = value
        End Set
    End Property

    Public Property ScannerObtainSeveralDocuments() As Boolean Implements IntnProcess.ScannerObtainSeveralDocuments
        Get
            Return Me.innerProcess.EscanerObtenerVariosDocumentos
        End Get
        Set(ByVal value As Boolean)
            Me.innerProcess.EscanerObtenerVariosDocumentos = value
        End Set
    End Property

    Public Property ScannerAlternateSeveralDocuments() As Boolean Implements IntnProcess.ScannerAlternateSeveralDocuments
        Get
            Return Me.innerProcess.EscanerIntercalarVariosDocumentos
        End Get
        Set(ByVal value As Boolean)
            Me.innerProcess.EscanerIntercalarVariosDocumentos = value
        End Set
    End Property

    ''' <summary>
    ''' Quality integer forwarded without validation.
    ''' </summary>
    Public Property ScannerObtainSeveralDocumentsQuality() As Integer Implements IntnProcess.ScannerObtainSeveralDocumentsQuality
        Get
            Return Me.innerProcess.EscanerObtenerVariosDocumentosCalidad
        End Get
        Set(ByVal value As Integer)
            Me.innerProcess.EscanerObtenerVariosDocumentosCalidad = value
        End Set
    End Property

    ''' <summary>
    ''' This and the next property are two separate inner switches for manual flatbed scanning while
    ''' the reverse side is awaited.
    ''' </summary>
    Public Property ScannerFlatBedPaperSourceCreateWaitReverseFile() As Boolean Implements IntnProcess.ScannerFlatBedPaperSourceCreateWaitReverseFile
        Get
            Return Me.innerProcess.EscanerOrigenCamaPlanaManualCrearArchivoEsperaReverso
        End Get
        Set(ByVal value As Boolean)
            Me.innerProcess.EscanerOrigenCamaPlanaManualCrearArchivoEsperaReverso = value
        End Set
    End Property

    Public Property ScannerFlatBedPaperSourceShowFormWithImageReverseWait() As Boolean Implements IntnProcess.ScannerFlatBedPaperSourceShowFormWithImageReverseWait
        Get
            Return Me.innerProcess.EscanerOrigenCamaPlanaManualMostrarFormularioConImagenEsperaReverso
        End Get
        Set(ByVal value As Boolean)
            Me.innerProcess.EscanerOrigenCamaPlanaManualMostrarFormularioConImagenEsperaReverso = value
        End Set
    End Property

    ''' <summary>
    ''' Takes one of the EnumScannerPaperSource values, numbered 0 to 4 below.
    ''' </summary>
    Public Property ScannerPaperSource() As Eng.EnumScannerPaperSource Implements IntnProcess.ScannerPaperSource
        Get
            Return Me.innerProcess.EscanerOrigenPapel
        End Get
        Set(ByVal value As Eng.EnumScannerPaperSource)
            Me.innerProcess.EscanerOrigenPapel = value
        End Set
    End Property

    Public Property ScannerShowConfigWindow() As Boolean Implements IntnProcess.ScannerShowConfigWindow
        Get
            Return Me.innerProcess.EscanerMostrarVentanaConfiguracion
        End Get
        Set(ByVal value As Boolean)
            Me.innerProcess.EscanerMostrarVentanaConfiguracion = value
        End Set
    End Property

    Public Property ScannerShowProgressWindow() As Boolean Implements IntnProcess.ScannerShowProgressWindow
        Get
            Return Me.innerProcess.EscanerMostrarVentanaProgreso
        End Get
        Set(ByVal value As Boolean)
            Me.innerProcess.EscanerMostrarVentanaProgreso = value
        End Set
    End Property

    ''' <summary>
    ''' The native window handle is stored by the inner process; the wrapper does not check it.
    ''' </summary>
    Public Property WindowsHandler() As IntPtr Implements IntnProcess.WindowsHandler
        Get
            Return Me.innerProcess.HandlerVentana
        End Get
        Set(ByVal value As IntPtr)
            Me.innerProcess.HandlerVentana = value
        End Set
    End Property

    Public Property ReadReceiptAcknowledged() As Boolean Implements IntnProcess.ReadReceiptAcknowledged
        Get
            Return Me.innerProcess.LeerAcuseDeRecibo
        End Get
        Set(ByVal value As Boolean)
            Me.innerProcess.LeerAcuseDeRecibo = value
        End Set
    End Property

    ''' <summary>
    ''' Receipt identifier passed as text, alongside the ReadReceiptAcknowledged flag.
    ''' </summary>
    Public Property IDReceiptAcknowledged As String Implements IntnProcess.IDReceiptAcknowledged
        Get
            Return Me.innerProcess.AcuseDeReciboID
        End Get
        Set(value As String)
            Me.innerProcess.AcuseDeReciboID = value
        End Set
    End Property

    Public Property ImageObtainedFromCamera As Boolean Implements IntnProcess.ImageObtainedFromCamera
        Get
            Return Me.innerProcess.ImagenesObtenidasCamara
        End Get
        Set(value As Boolean)
            Me.innerProcess.ImagenesObtenidasCamara = value
        End Set
    End Property

#End Region


#End Region

#Region "Methods"

#Region "Inherited"

    ''' <summary>
    ''' Each processing method calls one inner operation and copies its code and text into a public
    ''' Result. An empty inner text therefore shows the standard message for that code.
    ''' </summary>
    Public Function ProcessFromFile() As IResult Implements IntnProcess.ProcessFromFile
        Return New Result(Me.innerProcess.ProcesarArchivo)
    End Function

    ''' <summary>
    ''' Both streams go to the inner process as given. This method neither reads, rewinds nor
    ''' disposes them, so the caller keeps ownership.
    ''' </summary>
    Public Function ProcessFromStream(ByVal ObserveStream As System.IO.Stream, ByVal ReverseStream As System.IO.Stream) As IResult Implements IntnProcess.ProcessFromStream
        Return New Result(Me.innerProcess.ProcesarDesdeStream(ObserveStream, ReverseStream))
    End Function

    Public Function ProcessFromFolder() As IResult Implements IntnProcess.ProcessFromFolder
        Return New Result(Me.innerProcess.ProcesarDesdeCarpeta)
    End Function

    Public Function ProcessFromScanner() As IResult Implements IntnProcess.ProcessFromScanner
        Return New Result(Me.innerProcess.ProcesarDesdeEscaner)
    End Function

    ''' <summary>
    ''' Same result wrapping as the other calls, around the inner re-read operation.
    ''' </summary>
    Public Function ReProcess_Document() As IResult Implements IntnProcess.ReProcess_Document
        Return New Result(Me.innerProcess.ReLeerDatos_DocumentoProcesado)
    End Function

    ''' <summary>
    ''' Same result wrapping, around the inner scan call.
    ''' </summary>
    Public Function ScanIdentityDocument() As IResult Implements IntnProcess.ScanIdentityDocument
        Return New Result(Me.innerProcess.EscanearDi)
    End Function

#End Region


#End Region

#Region "Events"

#Region "Inherited"

    ''' <summary>
    ''' Relays the inner per-document event, wrapping the inner document in a new
    ''' ntnIdentityDocument on each raise.
    ''' </summary>
    Private Sub ProcessedElement(ByVal value As IntnDocumentoIdentidad)
        RaiseEvent ElementProcessed(New ntnIdentityDocument(value))
    End Sub

    ''' <summary>
    ''' Relays completion with the inner result copied into a Result. A Nothing inner result would
    ''' fail in the Result constructor when Codigo is read.
    ''' </summary>
    Private Sub ProcessCompleted(ByVal value As IResultado)
        RaiseEvent ProcessFinished(New Result(value))
    End Sub

    ''' <summary>
    ''' The integer from the inner start event is passed on unchanged.
    ''' </summary>
    Private Sub ProcessStart(ByVal value As Integer)
        RaiseEvent ProcessStarted(value)
    End Sub

#End Region

    ''' <summary>
    ''' Public events raised only by the three relays above, so they fire only while the constructor
    ''' wiring is in place.
    ''' </summary>
    Public Event ProcessFinished As IntnProcess.ProcessFinishedEventHandler Implements IntnProcess.ProcessFinished
    Public Event ElementProcessed As IntnProcess.ElementProcessedEventHandler Implements IntnProcess.ElementProcessed
    Public Event ProcessStarted As IntnProcess.ProcessStartedEventHandler Implements IntnProcess.ProcessStarted

#End Region

End Class
''' <summary>
''' Carries an EnumResult code and a message. The message is custom text when set, otherwise the
''' standard text for the code.
''' </summary>
<Guid("533D4947-9A98-41C7-82A4-1BC5E4694CC0")> _
Public Class Result
    Implements IResult

#Region "Private variables"

    ''' <summary>
    ''' Defaults to Ok (0) when the parameterless constructor is used.
    ''' </summary>
    Private _Code As EnumResult
    ''' <summary>
    ''' Custom message. While it is Nothing or empty, Text returns the table entry for Code.
    ''' </summary>
    Private TextoEstandar As String = ""

    ''' <summary>
    ''' One shared table for all instances. It has 10 entries, and LicenseProblem, CodebarError,
    ''' ErrorCMC7PartialRead and OMR are not among them. With one of those codes and no custom text,
    ''' the Text getter throws KeyNotFoundException.
    ''' </summary>
    Private Shared ResultadoMensajes As New Dictionary(Of EnumResult, String) From { _
        {EnumResult.Ok, "Correct"}, _
        {EnumResult.General, "Error"}, _
        {EnumResult.RC_FAILURE, "Scanner connection error"}, _
        {EnumResult.RC_NOT_DS_FJTWAIN, "No scaner valid driver could be found"}, _
        {EnumResult.RC_CANCEL, "Operation cancelled"}, _
        {EnumResult.ImageError, "Image Processing Error"}, _
        {EnumResult.PathError, "Error in configuration path. Check Config.xml"}, _
        {EnumResult.ProcessingError, "Error processing documents."}, _
        {EnumResult.OCRError, "Error in OCR"}, _
        {EnumResult.ImageFliped, "Fliped Image Detected"}}

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Copies the code first, then the text. For example, Codigo RC_CANCEL with empty Texto gives
    ''' Text "Operation cancelled".
    ''' </summary>
    Friend Sub New(ByVal resultado As IResultado)
        Me.Code = resultado.Codigo
        Me.Text = resultado.Texto
    End Sub

    ''' <summary>
    ''' Public parameterless constructor, which COM needs to create the class. The result starts as
    ''' Ok, so Text reads "Correct" until it is changed.
    ''' </summary>
    Public Sub New()
    End Sub

#End Region

#Region "Properties"

    Public Property Code() As EnumResult Implements IResult.Code
        Get
            Return _Code
        End Get
        Set(ByVal value As EnumResult)
            _Code = value
        End Set
    End Property

    Public Property Text() As String Implements IResult.Text
        Get
            ' IsNullOrEmpty treats Nothing and empty text alike, so both fall back to the table
            ' lookup keyed by the current Code.
            If String.IsNullOrEmpty(TextoEstandar) Then
                Return ResultadoMensajes(Me.Code)
            Else
                Return TextoEstandar
            End If
        End Get
        Set(ByVal value As String)
            ' Setting Nothing or empty text restores the standard message. A later change to Code
            ' then also changes the text returned.
            TextoEstandar = value
        End Set
    End Property

#End Region

End Class
''' <summary>
''' Integer values cross the COM boundary, so existing numbers must stay fixed. OMR has no explicit
''' value and takes 13, one more than ErrorCMC7PartialRead.
''' </summary>
<Guid("422B28A8-152F-485E-8A07-A79BDCCADED0")> _
Public Enum EnumResult As Integer
    Ok = 0
    General = 1
    RC_FAILURE = 2
    RC_NOT_DS_FJTWAIN = 3
    RC_CANCEL = 4
    ImageError = 5
    PathError = 6
    ProcessingError = 7
    OCRError = 8
    LicenseProblem = 9
    ImageFliped = 10
    CodebarError = 11
    ErrorCMC7PartialRead = 12
    OMR
End Enum
''' <summary>
''' Numbered contiguously from -1 to 17. The Description attributes carry display text, readable
''' through reflection or TypeDescriptor, and are separate from the member names.
''' </summary>
<Guid("DCFAA21B-319D-4B6A-8B0E-20B1FDBE4500")> _
Public Enum EnumDocumentType As Integer
    <Description("Unknown")> Unknown = -1
    <Description("DNI")> DNI = 0
    <Description("eDNI")> eDNI = 1
    <Description("DNI Deprecated Version")> DNIOld = 2
    <Description("Passport")> Passport = 3
    <Description("Residence Permit")> ResidencePermit = 4
    <Description("NIE")> NIE = 5
    <Description("NIE Deprecated Version")> NIEOld = 6
    <Description("Driver Permit/License")> DriverPermit = 7
    <Description("No Allowed")> NotAnIdentityDocument = 8
    <Description("Not Spanish Document")> NotSpanish = 9
    <Description("Identity Card/Document")> IDCard = 10
    <Description("Bank Check")> Bank_Check = 11
    <Description("Codebar type 1D")> CodeBar1D = 12
    <Description("Codebar type DataMatrix")> CodeBarDataMatrix = 13
    <Description("Codebar type PDF417")> CodeBarPDF417 = 14
    <Description("Codebar type QR")> CodeBarQR = 15
    <Description("Receipt acknowledgement")> Acuse = 16
    <Description("eDNI 3.0")> eDNI30 = 17
End Enum

''' <summary>
''' From 0 to 13 and from 18 to 83, each observe value is even and its reverse is the next odd
''' number; for example, GermanIDCardObserve is 24 and GermanIDCardReverse is 25. Values 14 to 17
''' are single entries that break this pairing.
''' </summary>
<Guid("505A5E38-D8BA-42B8-B412-EAD121AABFEE")> _
Public Enum EnumDocumentSideType As Integer
    <Description("Unknown")> Unknown = -1
    <Description("DNI Observe")> DNIObserve = 0
    <Description("DNI Reverse")> DNIReverse = 1
    <Description("eDNI Observe")> eDNIObserve = 2
    <Description("eDNI Reverse")> eDNIReverse = 3
    <Description("DNI Deprecated Observe")> DNIDeprecatedObserve = 4
    <Description("DNI Deprecated Reverse")> DNIDeprecatedReverse = 5
    <Description("Residence Permit Observe")> ResidencePermitObserve = 6
    <Description("Residence Permit Reverse")> ResidencePermitReverse = 7
    <Description("NIE Observe")> NIEObserve = 8
    <Description("NIE Reverse")> NIEReverse = 9
    <Description("NIE Deprecated Observe")> NIEDeprecatedObserve = 10
    <Description("NIE Deprecated Reverse")> NIEDeprecatedReverse = 11
    <Description("Driving Permit Observe")> DrivingPermitObserve = 12
    <Description("Driving Permit Reverse")> DrivingPermitReverse = 13
    <Description("Spanish Passport")> SpanishPassport = 14
    <Description("Spanish Passport Deprecated")> SpanishPassportDeprecated = 15
    <Description("Passport")> Passport = 16
    <Description("Not Allowed")> NotAllowed = 17
    <Description("Id Card Observe")> IdCardObserve = 18
    <Description("Id Card Reverse")> IdCardReverse = 19
    <Description("Bank Check Observe")> BankCheckA = 20
    <Description("Bank Check Reverse")> BankCheckB = 21
    <Description("Barcode Observe")> BarcodeObserve = 22
    <Description("Barcode Reverse")> BarcodeReverse = 23
    <Description("German ID Card Observe")> GermanIDCardObserve = 24
    <Description("German ID Card Reverse")> GermanIDCardReverse = 25
    <Description("Austria ID Card Observe")> AustriaIDCardObserve = 26
    <Description("Austria ID Card Reverse")> AustriaIDCardReverse = 27
    <Description("Belgium ID Card Observe")> BelgiumIDCardObserve = 28
    <Description("Belgium ID Card Reverse")> BelgiumIDCardReverse = 29
    <Description("Bulgaria ID Card Observe")> BulgariaIDCardObserve = 30
    <Description("Bulgaria ID Card  Reverse")> BulgariaIDCardReverse = 31
    <Description("Czech ID Card Observe")> CzechIDCardObserve = 32
    <Description("Czech ID Card Reverse")> CzechIDCardReverse = 33
    <Description("Slovakia ID Card Observe")> SlovakiaIDCardObserve = 34
    <Description("Slovakia ID Card  Reverse")> SlovakiaIDCardReverse = 35
    <Description("Slovenia ID Card Observe")> SloveniaIDCardObserve = 36
    <Description("Slovenia ID Card Reverse")> SloveniaIDCardReverse = 37
    <Description("Estonia ID Card Observe")> EstoniaIDCardObserve = 38
    <Description("Estonia ID Card Reverse")> EstoniaIDCardReverse = 39
    <Description("Finland ID Card Observe")> FinlandIDCardObserve = 40
    <Description("Finland ID Card Reverse")> FinlandIDCardReverse = 41
    <Description("France ID Card Observe")> FranceIDCardObserve = 42
    <Description("France ID Card Reverse")> FranceIDCardReverse = 43
    <Description("Lithuania ID Card Observe")> LithuaniaIDCardObserve = 44
    <Description("Lithuania ID Card Reverse")> LithuaniaIDCardReverse = 45
    <Description("Luxembourg ID Card Observe")> LuxembourgIDCardObserve = 46
    <Description("Luxembourg ID Card  Reverse")> LuxembourgIDCardReverse = 47
    <Description("Malta ID Card Observe")> MaltaIdCardObserve = 48
    <Description("Malta ID Card Reverse")> MaltaIdCardReverse = 49
    <Description("Netherlands ID Card Observe")> NetherlandsIDCardObserve = 50
    <Description("Netherlands ID Card Reverse")> NetherlandsIDCardReverse = 51
    <Description("Poland ID Card Observe")> PolandIDCardObserve = 52
    <Description("Poland ID Card Reverse")> PolandIDCardReverse = 53
    <Description("Portugal ID Card Observe")> PortugalIDCardObserve = 54
    <Description("Portugal ID Card Reverse")> PortugalIDCardReverse = 55
    <Description("Romania ID Card Observe")> RomaniaIDCardObserve = 56
    <Description("Romania ID Card Reverse")> RomaniaIDCardReverse = 57
    <Description("Sweden ID Card Observe")> SwedenIDCardObserve = 58
    <Description("Sweden ID Card Reverse")> SwedenIDCardReverse = 59
    <Description("German ID Card Deprecated Observe")> GermanIDCardDeprecatedObserve = 60
    <Description("German ID Card Deprecated Reverse")> GermanIDCardDeprecatedReverse = 61
    <Description("Netherlands ID Card Deprecated Observe")> NetherlandsIDCardDeprecatedObserve = 62
    <Description("Netherlands ID Card Deprecated Reverse")> NetherlandsIDCardDeprecatedReverse = 63
    <Description("Colombia ID Card  Observe")> ColombiaIDCardObserve = 64
    <Description("Colombia ID Card  Reverse")> ColombiaIDCardReverse = 65
    <Description("Italy Residence Permit Observe")> ItalyResidencePermitObserve = 66
    <Description("Italy Residence Permit Reverse")> ItalyResidencePermitItaliaReverse = 67
    <Description("Lithuania Residence Permit Observe")> LithuaniaResidencePermitObserve = 68
    <Description("Lithuania Residence Permit Reverse")> LithuaniaResidencePermitReverse = 69
    <Description("Bulgaria ID Card Deprecated Observe")> BulgariaIDCardDeprecatedObserve = 70
    <Description("Bulgaria ID Card Deprecated Reverse")> BulgariaIDCardDeprecatedReverse = 71
    <Description("NIE Student Observe")> NIEStudentObserve = 72
    <Description("NIE Student Reverse")> NIEStudentReverse = 73
    <Description("Residence Permit IR Observe")> ResidencePermitIRObserve = 74
    <Description("Residence Permit IR Reverse")> ResidencePermitIRReverse = 75
    <Description("Switzerland ID Card Observe")> SwitzerlandIDCardObserve = 76
    <Description("Switzerland ID Card Reverse")> SwitzerlandIDCardReverse = 77
    <Description("NetherlandsVersion011 Observe")> NetherlandsVersion011Observe = 78
    <Description("NetherlandsVersion011 Reverse")> NetherlandsVersion011Reverse = 79
    <Description("Belgium Underage ID Card Observe")> BelgiumUnderageIDCardObserve = 80
    <Description("Belgium Underage ID Card Reverse")> BelgiumUnderageIDCardReverse = 81
    <Description("eDNI 3.0 Observe")> eDNI30CaraA = 82
    <Description("eDNI 3.0 Reverse")> eDNI30CaraB = 83
End Enum
''' <summary>
''' No explicit values, so numbering starts at 0: TIFF is 0, PNG is 9 and WMF is 10. Inserting a
''' member shifts every later number.
''' </summary>
<Guid("39279A82-54C7-494F-81D3-2979B744FAE6")> _
Public Enum EnumImageFormats As Integer
    TIFF
    JPEG
    BMP
    GIF
    J2K
    JP2
    JBIG2
    PDF
    PDFA
    PNG
    WMF
End Enum
''' <summary>
''' Implicit values 0 to 3, with ScannerConfigured last at 3.
''' </summary>
<Guid("0F229C8C-19BA-4B28-9DCC-316CFB1615C3")> _
Public Enum EnumImageColor As Integer
    Color
    GreyScale
    BlackAndWhite
    ScannerConfigured
End Enum
''' <summary>
''' Implicit values: None 0, Hight 1, Medium 2, Low 3.
''' </summary>
<Guid("52E93599-7A72-4D4A-A36E-31D2B73AF784")> _
Public Enum EnumCompression As Integer
    None
    Hight
    Medium
    Low
End Enum

''' <summary>
''' Way, the scanner uses to put the page in the getting zone.
''' </summary>
<Guid("D08E1A5A-3C61-4CD2-AE00-FA2FD92E4A67")> _
Public Enum EnumScannerPaperSource As Integer
    ''' <summary>
    ''' Automatic. Typically assumes ADF
    ''' </summary>
    Auto
    ''' <summary>
    ''' Obtains the page from the flatbed
    ''' </summary>
    Flat_Bed
    ''' <summary>
    ''' Takes implicit value 2, after Auto 0 and Flat_Bed 1; ADF_DUPLEX is 3 and ADF is 4.
    ''' </summary>
    Manual_Flat_Bed
    ''' <summary>
    ''' ADF Duplex
    ''' </summary>
    ADF_DUPLEX
    ''' <summary>
    ''' ADF Simple
    ''' </summary>
    ADF
End Enum

''' <summary>
''' Gender of the document's holder
''' </summary>
<Guid("88D74BAC-F823-4A2C-BDB5-75AB06977453")> _
Public Enum EnumGender As Integer
    ''' <summary>
    ''' Male is 0 and Female is 1 by implicit numbering, with matching Description texts.
    ''' </summary>
    <Description("Male")> Male
    <Description("Female")> Female
End Enum
