''' <summary>
''' Exception for scan failures carrying an error type plus separate result codes for the reserve,
''' scan and release steps; no constructor sets these, so each holds its enum default until
''' assigned.
''' </summary>
Public class ScanSnap_ScanException 
    Inherits System.Exception

    Public Property ErrorType() As EnumScannerErrorType
    Public Property ErrorCodeReserve() As EnumReserveCommandResul
    Public Property ErrorCodeScan() As EnumSendScanResult
    Public Property ErrorCodeRelease() As EnumReleaseResul

    Public Sub New()
    End Sub

    Public Sub New(ByVal Message As String)
        MyBase.New(Message)
    End Sub

    Public Sub New(ByVal Message As String, ex as Exception)
        MyBase.New(Message, ex)         
    End Sub
End Class
