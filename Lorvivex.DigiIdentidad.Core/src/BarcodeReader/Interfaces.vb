Imports System.Runtime.InteropServices

' The barcode reader library that the engine calls (Lorvivex.BarcodeReader.Interfaces). No part held
' it; its only user is this part, so it lives here under the namespace the callers name.
Namespace Global.Lorvivex.BarcodeReader.Interfaces

    ''' <summary>
    ''' Kind of code a scan looks for.
    ''' </summary>
    <Guid("18B3B6C2-5C2C-4988-BD34-5CD3352D8D8D")>
    Public Enum EnumBarcodeType As Integer
        Enum_BarcodeType_1D_Barcode = 0
        Enum_BarcodeType_DataMatrix = 1
        Enum_BarcodeType_PDF417 = 2
        Enum_BarcodeType_QRCode = 3
    End Enum

    ''' <summary>
    ''' A linear symbology that Disable1DBarcodeSubtype can leave out of a 1D scan.
    ''' </summary>
    <Guid("F83C4358-B9B8-4DC9-BDAD-F62854B2AC89")>
    Public Enum EnumBarcode1DFormat As Integer
        ''' <summary>Code 39 read with its full-ASCII pairs (+A = a ...).</summary>
        Enum_Barcode_1D_Format_CODE_39_EXTENDED = 1
    End Enum

    ''' <summary>
    ''' FastWithZone reads only the zone given to scan; FastWithoutZone reads the whole image.
    ''' </summary>
    <Guid("395CA8F1-1DA0-4CF5-8461-0FBEFAABC5C1")>
    Public Enum EnumScanMode As Integer
        FastWithZone = 0
        FastWithoutZone = 1
    End Enum

    ''' <summary>
    ''' One code found, or the error of a scan that could not run.
    ''' </summary>
    <Guid("517AD52F-3C72-4045-880A-5E65BDD2FE27")>
    Public Interface IBarcodeResponse
        ReadOnly Property Value As String
        ReadOnly Property [Error] As Boolean
        ReadOnly Property ErrorMessage As String
    End Interface

    ''' <summary>
    ''' Reads the codes of an image of the imaging component, given by its handle. The feature is
    ''' licensed: CheckLicense asks the licence agent, AskLicense asks it for the licence, and a scan
    ''' without it answers with one error response.
    ''' </summary>
    <Guid("0A4319BC-CF8A-4421-9C0C-8A14621401E1")>
    Public Interface IBarCodeReader
        Property ScanMode As EnumScanMode
        Sub ResetCoords()
        Sub Disable1DBarcodeSubtype(ByVal Formato As EnumBarcode1DFormat)
        Function scan(ByVal ImageID As Integer, ByVal Tipo As EnumBarcodeType) As List(Of IBarcodeResponse)
        Function scan(ByVal ImageID As Integer, ByVal Tipo As EnumBarcodeType, ByVal Izda As Integer, ByVal Arriba As Integer, ByVal Ancho As Integer, ByVal Alto As Integer) As List(Of IBarcodeResponse)
        Function CheckLicense() As Boolean
        Function AskLicense() As Boolean
    End Interface

    ''' <summary>
    ''' Creates the reader.
    ''' </summary>
    <Guid("F14D34EE-723A-45C3-9037-D6A5A0BD785B")>
    Public Class BarcodeReaderFactory
        Public Function CreateBarcodeReader() As IBarCodeReader
            Return New Global.Lorvivex.BarcodeReader.BarcodeReader()
        End Function
    End Class

End Namespace
