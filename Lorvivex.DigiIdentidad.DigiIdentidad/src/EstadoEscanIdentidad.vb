' Decides whether identity scanning is available. The Core.Config permission is checked once and
' kept in shared fields. The feature counts as active only when that permission holds and the
' general ModoEscanIdentidad option is set.
Imports System.Runtime.Serialization.Formatters.Binary

Public Class EstadoEscanIdentidad
    Private Shared Property InicializadoPermiso As Boolean = False
    Private Shared Property Activado As Boolean = False
    Private Shared Property Permiso As Boolean = False

    Public Function TienePermiso() As Boolean
        If InicializadoPermiso Then
            Return Permiso
        End If
        Permiso = (New Core.Config()).ComprobarPermisoEscanIdentidad()
        InicializadoPermiso = True
        Return Permiso
    End Function

    Public Function EstaActivado() As Boolean
        Dim disp As New Core.Config
        ' AndAlso skips reading the option when the permission is missing.
        Activado = TienePermiso() AndAlso OpcionesGeneral.Default.ModoEscanIdentidad
        Return Activado
    End Function
End Class
