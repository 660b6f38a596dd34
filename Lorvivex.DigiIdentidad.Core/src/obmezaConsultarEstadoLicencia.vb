' Builds a licence information object from the values held in EstadoLicencia. Consultar copies
' them as they stand, while Checkear first runs ControlLicencias.ChequearPermiso and copies them
' afterwards.
Imports System.Runtime.InteropServices

<Guid("D4826A5A-CEDB-45C6-AA5E-06F90E7F2070")>
Public Class ntnConsultarEstadoLicencia
    Implements IntnConsultarEstadoLicencia

    ''' <summary>
    ''' Runs no check, so callers see whatever an earlier check left in EstadoLicencia.
    ''' </summary>
    Public Function Consultar() As IntnInformacionLicencia Implements IntnConsultarEstadoLicencia.Consultar

        Return New obmezaInformacionLicencia() With {.PermisoEjecutar = EstadoLicencia.PermisoEjecutar, .TextoParaIntegrador = EstadoLicencia.TextoParaIntegrador, _
                                                  .CodigoParaIntegrador = EstadoLicencia.CodigoParaIntegrador, .FechaCaducidad = EstadoLicencia.FechaCaducidad, .EsDemo = EstadoLicencia.EsDemo}

    End Function

    Public Function Checkear() As IntnInformacionLicencia Implements IntnConsultarEstadoLicencia.Checkear
        Dim Control As New ControlLicencias
        ' The copy happens only after this call returns, so the result carries whatever this call
        ' leaves in EstadoLicencia.
        Control.ChequearPermiso()


        Return New obmezaInformacionLicencia() With {.PermisoEjecutar = EstadoLicencia.PermisoEjecutar, .TextoParaIntegrador = EstadoLicencia.TextoParaIntegrador, _
                                                .CodigoParaIntegrador = EstadoLicencia.CodigoParaIntegrador, .FechaCaducidad = EstadoLicencia.FechaCaducidad, .EsDemo = EstadoLicencia.EsDemo}

    End Function
End Class
