' Holds one snapshot of the licence state and exposes it through IntnInformacionLicencia.
Imports System.Runtime.InteropServices

<Guid("03BF5430-6507-4BC2-943D-3EBD54CF05C7")>
Public Class ntnInformacionLicencia
    Implements IntnInformacionLicencia

    ''' <summary>
    ''' These defaults describe a licence not yet consulted: no permission, placeholder text, a
    ''' Date.MinValue expiry and no demo flag.
    ''' </summary>
    Public Property PermisoEjecutar As Boolean = False Implements IntnInformacionLicencia.PermisoEjecutar

    Public Property TextoParaIntegrador As String = "Aún no consultada" Implements IntnInformacionLicencia.TextoParaIntegrador
    Public Property FechaCaducidad As Date = Date.MinValue Implements IntnInformacionLicencia.FechaCaducidad
    Public Property EsDemo As Boolean = False Implements IntnInformacionLicencia.EsDemo
    ''' <summary>
    ''' This property is Friend and is not part of the interface, so code outside this assembly can
    ''' neither read nor set it.
    ''' </summary>
    Friend Property CodigoParaIntegrador As EResultado

End Class
