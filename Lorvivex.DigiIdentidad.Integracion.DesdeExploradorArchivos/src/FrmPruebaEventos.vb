''' <summary>
''' Test window. Each button fires one signal, and nothing is started when the application is not
''' running.
''' </summary>
Public Class FrmPruebaEventos

    ' Pisa la accion de comportamiento por defecto
    Private Sub accionArchivo()
        Dim detectorDigiIdentidad As New DetectorDigiIdentidad
        If detectorDigiIdentidad.DigiIdentidadEstaAbierto() Then
            ' The event carries no file or folder name, only that an action of this kind was
            ' requested.
            Dim lanzadorDeEventos As New LanzadorDeEventos
            lanzadorDeEventos.LanzarProcesarDesdeArchivo()
            'quiere decir que no abre la apliacion
        Else
            'sigo con el coportamiento por defecto.
        End If
    End Sub

    Private Sub accionCarpeta()
        Dim detectorDigiIdentidad As New DetectorDigiIdentidad
        If detectorDigiIdentidad.DigiIdentidadEstaAbierto() Then
            Dim lanzadorDeEventos As New LanzadorDeEventos
            lanzadorDeEventos.LanzarProcesarDesdeCarpeta()
            'quiere decir que no abre la apliacion
        Else
            'sigo con el coportamiento por defecto.
        End If
    End Sub

    Private Sub accionEscaner()
        Dim detectorDigiIdentidad As New DetectorDigiIdentidad
        If detectorDigiIdentidad.DigiIdentidadEstaAbierto() Then
            Dim lanzadorDeEventos As New LanzadorDeEventos
            lanzadorDeEventos.LanzarProcesarDesdeEscaner()
            'quiere decir que no abre la apliacion
        Else
            'sigo con el coportamiento por defecto.
        End If
    End Sub
    Private Sub btnAccionArchivo_Click(sender As Object, e As EventArgs) Handles btnAccionArchivo.Click
        accionArchivo()
    End Sub

    Private Sub btnAccionCarpeta_Click(sender As Object, e As EventArgs) Handles btnAccionCarpeta.Click
        accionCarpeta()
    End Sub

    Private Sub btnAccionEscaner_Click(sender As Object, e As EventArgs) Handles btnAccionEscaner.Click
        accionEscaner()

    End Sub
End Class
