' Declares scanner selection and licensing for COM. A scanner is chosen interactively or by name
' and listed either as an IList or as a String() array for COM. Licenses for CMC7 and barcode
' reading each have a separate Check function and Ask function, and both return a Boolean.
Imports System.Runtime.InteropServices

<Guid("EB96AE53-55B0-4FE3-B3C2-B63ED24A6E6D")>
Public Interface IntnConfig

    Function SelectScanner() As IResult
    Function SelectScannerByName(Name As String) As IResult
    Function OpenScannerConfig() As IResult

    Function GetScannerList() As IList(Of String)

    Property ScannerName() As String
    Property ScannerFlatBed() As Integer
    Function GetScannerListCOM() As String()

    Property WindowHandler() As IntPtr

#Region "CMC7"
#Region "Check"
    Function CheckLicenseForCMC7Reading() As Boolean
#End Region

#Region "Ask"
    Function AskForCMC7ReadingLicense() As Boolean
#End Region

#End Region
#Region "Barcode"
#Region "Check"
    Function CheckLicenseForBarcodeReading() As Boolean
#End Region

#Region "Ask"
    Function AskForCMC7BarcodeReading() As Boolean
#End Region
#End Region
End Interface
