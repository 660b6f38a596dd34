' Top-level object for a client, exposing a settable IProcesar and IConfig pair; IntnFactoria can
' also create each one separately.
Imports System.Runtime.InteropServices
Imports Lorvivex.DigiIdentidad.OMR.Acuses
Imports Lorvivex.BarcodeReader.Interfaces
Imports Lorvivex.ImageUtilities.Interfaces

<System.Runtime.InteropServices.Guid("DF222B2E-D7E6-4704-85A9-1680EB0CDF13")>
Public Interface IntnIdentidad

    Property Procesar As IProcesar
    Property Configuracion As IConfig

End Interface
