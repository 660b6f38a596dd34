' Describes one processed identity document. Its settings cover order, type, side types and
' rotations, and its image paths cover both sides plus the picture and the signature. Most
' recognized text fields are paired with an integer confidence. The document also holds barcode,
' bank check and receipt results, and it offers export to HTML, CSV and XML as well as re-saving
' of its images. Barcode results appear twice: as a List hidden from COM and as an array that COM
' clients can read.
Imports System.Runtime.InteropServices
Imports Lorvivex.BarcodeReader.Interfaces
Imports Lorvivex.DigiIdentidad.OMR.Acuses
Imports Lorvivex.CMC7Reader.Interfaces
Imports System.ComponentModel

<Guid("70F5C4CB-24B8-4AE0-AC78-081BE9E52E64")>
Public Interface IntnIdentityDocument

#Region "Settings"
    Property Order() As Integer
    Property DocumentType() As EnumDocumentType
    Property ObserveDocumentType() As EnumDocumentSideType
    Property ReverseDocumentType() As EnumDocumentSideType
    Property SwitchedSides() As Boolean


    Property RotationObserve() As Integer
    Property RotationReverse() As Integer

#End Region

#Region "ImagesPaths"

    Property ObserveImagePath() As String
    Property ReverseImagePath() As String

    Property PictureImagePath() As String
    Property SignatureImagePath() As String

#End Region

#Region "Data"

    Property DocumentNumber() As String
    Property DocumentNumberconfidence() As Integer


    Property Name() As String
    Property NameConfidence() As Integer


    Property FirstSurname() As String 'Diferents fields for the names.
    Property FirstSurnameConfidence() As Integer

    Property SecondSurname() As String
    Property SecondSurnameConfidence() As Integer

    ''' <summary>
    ''' These Bis fields have no confidence partner, unlike the primary name and surname fields.
    ''' </summary>
    Property FirstSurnameBis() As String
    Property SecondSurnameBis() As String
    Property NameBis() As String

    Property DateOfIssue() As String
    Property DateOfIssueConfidence() As Integer

    Property CaducityDate() As String
    Property CaducityDateConfidence() As Integer

    Property NationTrigram() As String
    Property NationTrigramConfidence() As Integer

    Property Nation() As String

    Property Birthplace() As String
    Property BirthplaceConfidence() As Integer
    Property BirthState() As String
    Property BirthStateConfidence() As Integer

    Property Birthday() As String
    Property BirthdayConfidence() As Integer

    Property BirthdayInObserve() As String

    Property ParentsNames() As String
    Property ParentsNamesConfidence() As Integer

    Property Gender() As EnumGender
    Property GenderConfidence() As Integer

    Property Address() As String
    Property AddressConfidence() As Integer

    Property Town() As String
    Property TownConfidence() As Integer

    Property State() As String
    Property StateConfidence() As Integer

    Property OcrReverse() As String

#End Region

    Property Notes() As String

    Property BirthPlaceIsANation() As Boolean

    ''' <summary>
    ''' ComVisible(False) keeps this generic List out of the COM type, so COM clients read
    ''' BarcodeResultsCOM instead.
    ''' </summary>
    <ComVisible(False)>
    Property BarcodeResult As List(Of IBarcodeResponse)

    ''' <summary>
    ''' This array form is hidden from editor completion, which steers .NET callers to
    ''' BarcodeResult, while COM callers still see it.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Property BarcodeResultsCOM As IBarcodeResponse()

    Property BankCheckResult() As ICMC7Read
    Property ReceiptAcknowledgementResult() As AcuseRecibo

    ''' <summary>
    ''' This overload takes both side image paths and an OnlyImages flag that defaults to False, and
    ''' it returns Object. The parameterless overload returns String.
    ''' </summary>
    Function ToHTML(PathObserve As String, PathReverse As String, Optional OnlyImages As Boolean = False) As Object
    Function ToHTML() As String

    Sub ToCSV(Path As String)
    Sub SerializareToXML(Path As String)
    Sub DeSerializeFromXML(Path As String)


    ''' <summary>
    ''' CompressionLevel defaults to EnumCompression.None when omitted, and the outcome comes back
    ''' as an IResult code and text.
    ''' </summary>
    Function SaveImagesAs(ByVal NewPath As String, ByVal ImageFormat As EnumImageFormats, Optional CompressionLevel As EnumCompression = EnumCompression.None) As IResult


    ''' <summary>
    ''' Each path parameter is optional and defaults to an empty string, so callers may pass any
    ''' subset by name. CompressionLevel again defaults to None.
    ''' </summary>
    Function SaveImagesIndividuallyAs(ByVal ImageFormat As EnumImageFormats, _
                                        Optional CompressionLevel As EnumCompression = EnumCompression.None, _
                                        Optional ByVal NewPathObserve As String = "", _
                                        Optional ByVal NewPathReverse As String = "", _
                                        Optional ByVal NewPathImagePicture As String = "", _
                                        Optional ByVal NewPathImageSignature As String = "") As IResult

    Property MRZDocumentTypeLetters() As String
    Property IsCompleteNameInMRZ() As Boolean
    Property SupportNumber() As String
    Property SupportNumberConfidence() As Integer
    Property IssuingCountryCode() As String
    Property IssuingCountryCodeConfidence() As Integer
    Property IssuingNation() As String


End Interface
