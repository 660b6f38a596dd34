' Answers two questions about acknowledgement of receipt: whether Core.Config grants permission,
' checked once and cached in shared fields, and whether the saved configuration switches the
' feature on.
Imports System.Runtime.Serialization.Formatters.Binary

Public Class EstadoAcuseRecibo
    Private Shared Property Inicializado As Boolean = False
    Private Shared Property Activado As Boolean = False
    Private Shared Property ConfigAcuseRecibo As New ConfiguracionDigiIdentidadAcuseRecibo

    Public Function TienePermiso() As Boolean

        ' The flags are Shared, so every instance reuses the first check's result for the rest of
        ' the process.
        If Inicializado Then
            Return Activado
        End If

        'Comprobar permiso y asignarle un valor. Deja aqui el estado
        Activado = (New Core.Config()).ComprobarPermisoLecturaAcusesDeRecibo()
        Inicializado = True
        'Lo devuelve
        Return Activado
    End Function

    Public Function EstaActivado() As Boolean
        ' Rereads the configuration file on every call and does not use the cached permission.
        Return ConfigAcuseRecibo.Load().AcuseReciboActivado
    End Function

End Class
