' License query result: whether running is permitted, text for the integrator, a Date-typed expiry
' and a demo flag.
Imports System.Runtime.InteropServices

<System.Runtime.InteropServices.Guid("8C114F0B-2FAE-4984-AE05-16DB73C9629D")>
Public Interface IntnInformacionLicencia

    Property PermisoEjecutar As Boolean
    Property TextoParaIntegrador As String
    Property FechaCaducidad As Date
    Property EsDemo As Boolean

End Interface
