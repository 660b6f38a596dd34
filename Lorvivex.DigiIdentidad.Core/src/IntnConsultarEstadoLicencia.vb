' Contract for license status queries; Consultar and Checkear both return an
' IntnInformacionLicencia.
Imports System.Runtime.InteropServices

<System.Runtime.InteropServices.Guid("502A2C95-46A5-469C-BF81-0218C28042F7")>
Public Interface IntnConsultarEstadoLicencia
    Function Consultar() As IntnInformacionLicencia
    Function Checkear() As IntnInformacionLicencia
End Interface
