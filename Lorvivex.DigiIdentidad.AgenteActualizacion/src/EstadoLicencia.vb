''' <summary>
''' Assembly-wide shared state: a permission flag and a user message that any code in the assembly
''' may set or read.
''' </summary>
Friend Module EstadoLicencia
    Friend PermisoActualizacion As Boolean
    Friend MensajeUsuario As String
End Module
