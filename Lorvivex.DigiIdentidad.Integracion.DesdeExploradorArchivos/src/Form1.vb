''' <summary>
''' Test window. Each button fires one signal, and nothing is started when the application is not
''' running.
''' </summary>
Public Class Form1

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
    ''' <summary>
    ''' Button1 drives the file action, Button2 the folder action and Button3 the scan action.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        accionArchivo()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        accionCarpeta()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        accionEscaner()

    End Sub
End Class
