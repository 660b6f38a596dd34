' Factory contract from which a client holding only this interface obtains each core object:
' identity, document, processing, configuration, license status, COM configuration and
' dictionaries.
Imports System.Runtime.InteropServices
Imports Lorvivex.DigiIdentidad.Core.Configuracion

<System.Runtime.InteropServices.Guid("3AE9110A-E5CC-4548-B0C2-9BCF782DFC9D")>
Public Interface IntnFactoria

    Function CrearIntnIdentidad() As IntnIdentidad
    Function CrearIntnDocumentoIdentidad() As IntnDocumentoIdentidad
    Function CrearIProcesar() As IProcesar
    Function CrearIConfig() As IConfig
    Function CrearIntnConsultarEstadoLicencia() As IntnConsultarEstadoLicencia
    Function CrearIConfiguracionCOM() As Configuracion.IConfiguracionCOM
    Function CrearIDiccionariosCOM() As IDiccionariosCOM

End Interface
