Imports System.IO

Public Module Main
    <STAThread()> _
    Sub Main()
        'Si esta abierto digi identidad le lanzo el evento y lo proceso
        Dim detectorDigiIdentidad As New DetectorDigiIdentidad
        ' Main reads no arguments and always takes the file action, either signalling DesdeArchivo
        ' or starting with "Comando Archivo".
        If (detectorDigiIdentidad.DigiIdentidadEstaAbierto) Then
            Dim lanzadorDeEventos As New LanzadorDeEventos
            lanzadorDeEventos.LanzarProcesarDesdeArchivo()
        Else
            'Si esta cerrado le busco el path y lo ejecuto
            Dim localizadorDigiIdentidad As New LocalizadorDeDigiIdentidad
            ' This may be empty, in which case a message is shown instead.
            Dim pathDigiIdentidad = localizadorDigiIdentidad.GetPath

            Dim launcher = New LanzadorDeDigiIdentidad
            launcher.LanzarComandoDesdeArchivo(pathDigiIdentidad)

        End If
    End Sub

End Module
