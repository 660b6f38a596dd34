' Declares the COM processing engine. Its properties set the image zones, the scanner options and
' what to obtain: the picture, the signature, only the data, or only the ICAO data.
' ScanIdentityDocument, ReProcess_Document and the ProcessFrom functions each return an IResult.
' Results are available as a list, an array and a single current document. Progress is raised
' through ProcessStarted with an Integer, ElementProcessed with a document, and ProcessFinished
' with an IResult.
Imports System.Runtime.InteropServices

<Guid("4B20DBB7-FABA-40DF-9603-0DEB8E21802B")>
Public Interface IntnProcess


#Region "ImageMesures"
    Property AssignImageZone_Observe() As ImageZone
    Property AssignImageZone_Reverse() As ImageZone

#End Region


#Region "ConfigScanner"

    Property ScannerPaperSource() As EnumScannerPaperSource
    Property ScannerFlatBedPaperSourceCreateWaitReverseFile() As Boolean
    Property ScannerFlatBedPaperSourceShowFormWithImageReverseWait() As Boolean

    Property ScannerGetOnlyOneSide() As Boolean
    Property ScannerGetOnlyOneSide_Observe() As Boolean

    Property ScannerObtainSeveralDocuments() As Boolean
    Property ScannerObtainSeveralDocumentsQuality() As Integer
    Property ScannerAlternateSeveralDocuments() As Boolean
    Property ScannerShowProgressWindow() As Boolean
    Property ScannerHowManyDocumentsToProcess() As Integer
    Property ScannerShowConfigWindow() As Boolean

    Property ScannerFlatBedDelay() As Integer

    Property ScannerCropByDocumentSize() As Boolean

    Property ScannerImageColor As EnumImageColor

#End Region

    Property ProcessedDocuments() As List(Of IntnIdentityDocument)
    Property ProcessSpecificDocumentType() As EnumDocumentType
    Property ObtainPicture() As Boolean

    Property ObtainSignature() As Boolean
    Property ObtainOnlyData() As Boolean
    Property ReadOnlyICAOData() As Boolean

    Property ProcessSourcePath() As String

    ''' <summary>
    ''' The array-typed counterpart of ProcessedDocuments, which COM clients can use.
    ''' </summary>
    Property ProcessedDocumentsArray() As IntnIdentityDocument()
    Property WindowsHandler() As IntPtr

    Property ProcessedDocument As IntnIdentityDocument

    Event ElementProcessed(ByVal value As IntnIdentityDocument)
    Event ProcessFinished(ByVal value As IResult)
    Event ProcessStarted(ByVal value As Integer)
    ''' <summary>
    ''' ComVisible(False) hides the BackgroundWorker from COM clients, but it stays reachable from
    ''' .NET code.
    ''' </summary>
    <ComVisible(False)>
    Property BackgroundWorker() As System.ComponentModel.BackgroundWorker

    Property ReadReceiptAcknowledged() As Boolean

    Property IDReceiptAcknowledged() As String

    Function ProcessFromScanner() As IResult
    Function ProcessFromFolder() As IResult
    Function ProcessFromFile() As IResult
    ''' <summary>
    ''' ProcessFromStream is the only entry point here that takes its input as arguments, one stream
    ''' per side. The other ProcessFrom functions take no arguments.
    ''' </summary>
    Function ProcessFromStream(ObserveStream As IO.Stream, ReverseStream As IO.Stream) As IResult

    Function ScanIdentityDocument() As IResult

    Function ReProcess_Document() As IResult

    Property ImageObtainedFromCamera() As Boolean
End Interface
