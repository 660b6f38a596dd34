' Saves a document through a repository chosen from the options; this is the path used when
' EscanIdentidad is enabled. The duplicates behaviour is decided first, possibly by asking the
' user. The repository then stores the images, writes an INI and deletes the source images, in
' that order, and a CSV is exported if enabled. Any exception returns False with its message.
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Integracion
Imports Lorvivex.DigiIdentidad.Repositorio

Public Class obmezaDocumentoIdentidadExternalProcessingEscanIdentidad
    Implements IObmezaDocumentoIdentidadExternalProcessing

    Public Function GuardarDocumento(currentDoc As ntnDocumentoIdentidad, ByRef strMensajeError As String) As Boolean Implements IObmezaDocumentoIdentidadExternalProcessing.GuardarDocumento
        Try
            Dim repositorioActual As Repositorio.Repositorio
            repositorioActual = FactoriaRepositorio.InstanciarRepositorioSegunOpciones()
            ' Decided once, before any write, because the same value drives both image storage and
            ' INI generation.
            Dim beh = LeerComportamientoParaDuplicados(currentDoc, repositorioActual)
            'Integración de la nueva Estructura de Carpetas
            repositorioActual.GuardarImagenesEstandar(currentDoc, beh)
            repositorioActual.GenerarIni(currentDoc, beh)

            ' The source images are deleted only after the images and INI were written, since an
            ' exception earlier skips this step.
            repositorioActual.BorrarImagenesOrigen(currentDoc)

            If OpcionesCarpetas.Default.ExportaraCSV Then
                Dim rutaExportarCSV As String = RutaCarpetasExportadosCSV() + QUITARCARACTERESNOVALIDOSNOMBREFILES(currentDoc.NumeroDocumento) + ".csv"
                currentDoc.ExportaraCSV(rutaExportarCSV)
            End If

        Catch ex As Exception
            ' Only the message goes back to the caller; nothing is logged here.
            strMensajeError = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' "Sobrescribir" and any unknown value give Sobrescribir. "Preguntar" only asks when the
    ''' document number already exists, and otherwise also overwrites. The user's choice is returned
    ''' as it is.
    ''' </summary>
    Private Function LeerComportamientoParaDuplicados(currentDoc As ntnDocumentoIdentidad, repo As Repositorio.Repositorio) As Repositorio.Repositorio.ComportamientoExisteImagen
        Dim defaultBehaviour As Repositorio.Repositorio.ComportamientoExisteImagen = Repositorio.Repositorio.ComportamientoExisteImagen.Sobrescribir

        'Tratamiento de la carpeta Duplicados
        If OpcionesGeneral.Default.Duplicados = "Sobrescribir" Then
            defaultBehaviour = Repositorio.Repositorio.ComportamientoExisteImagen.Sobrescribir
        End If
        If OpcionesGeneral.Default.Duplicados = "Renombrar" Then
            defaultBehaviour = Repositorio.Repositorio.ComportamientoExisteImagen.Renombrar
        End If
        If OpcionesGeneral.Default.Duplicados = "Preguntar" Then
            If repo.ExisteObtenDI(currentDoc.NumeroDocumento) Then
                ' Preguntar: Mostrar ventana de selección
                Dim pathAnverso As String = String.Empty
                Dim pathReverso As String = String.Empty
                ' pathAnverso and pathReverso are filled ByRef with the paths of the images
                ' already stored for this document.
                repo.PathImagenes(currentDoc, pathAnverso, pathReverso)
                Dim ventana As New SeleccionarDuplicados(currentDoc, pathAnverso, pathReverso)
                ' The modal dialog blocks until it is closed, and the value it leaves in
                ' seleccionUsuario decides the behaviour.
                ventana.ShowDialog()
                Return ventana.seleccionUsuario
            End If
        End If

        Return defaultBehaviour
    End Function
End Class
