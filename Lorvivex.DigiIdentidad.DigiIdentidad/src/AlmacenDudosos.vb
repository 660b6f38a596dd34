' Moves documents flagged as doubtful into a Dudosos folder under the unprocessed-images path,
' choosing the routine by document type. Acknowledgements of receipt go into
' Dudosos\sede\notificador. Cheques, barcode types and all other types share the flat DNI routine,
' which also moves the back image. Each move copies with overwrite, then deletes the source, and
' is skipped when the file already sits at its destination.
Imports Lorvivex.DigiIdentidad.Core

Public Class AlmacenDudosos

    Private Almacenes As Dictionary(Of ntnTipoDocumento, Action(Of IntnDocumentoIdentidad))

    Public Sub New()
        Almacenes = New Dictionary(Of ntnTipoDocumento, Action(Of IntnDocumentoIdentidad))
        Almacenes.Add(ntnTipoDocumento.AcuseRecibo, AddressOf AlmacenarAcuseRecibo)
        Almacenes.Add(ntnTipoDocumento.Cheque, AddressOf AlmacenarCheque)
        Almacenes.Add(ntnTipoDocumento.Codigobarras1D_Programa, AddressOf AlmacenarCodigoBarras)
        Almacenes.Add(ntnTipoDocumento.DNI, AddressOf AlmacenarDNI)
    End Sub

    ''' <summary>
    ''' The barcode types are grouped by comparing enum values, so this relies on their numeric
    ''' order. Any type not matched earlier, not only DNI, falls to the DNI routine.
    ''' </summary>
    Public Sub Almacenar(documento As IntnDocumentoIdentidad)
        If documento.TipoDeDocumento = ntnTipoDocumento.AcuseRecibo Then
            Almacenes(ntnTipoDocumento.AcuseRecibo)(documento)
        ElseIf documento.TipoDeDocumento = ntnTipoDocumento.Cheque Then
            Almacenes(ntnTipoDocumento.Cheque)(documento)
        ElseIf documento.TipoDeDocumento >= ntnTipoDocumento.Codigobarras1D_Programa And documento.TipoDeDocumento <= ntnTipoDocumento.Codigobarras_Generico Then
            Almacenes(ntnTipoDocumento.Codigobarras1D_Programa)(documento)
        Else
            Almacenes(ntnTipoDocumento.DNI)(documento)
        End If
    End Sub

    Private Sub AlmacenarAcuseRecibo(documento As IntnDocumentoIdentidad)
        Dim rutacarpetaresultados As String = ModOpcionesCarpetas.RutaCarpetasImagenesSinProcesar(True)
        Dim sede As String
        Dim notificador As String
        Dim nombreArchivo As String
        Dim rutaCarpetaSede As String
        Dim rutaCarpetaNotificador As String
        Dim rutaDestino As String

        ' Path.Combine with an empty sede or notificador returns the parent path unchanged, so
        ' such documents land in a higher folder.
        sede = documento.ResultadoAcuseRecibo.Sede
        notificador = documento.ResultadoAcuseRecibo.Notificador
        nombreArchivo = IO.Path.GetFileName(documento.RutaImagenAnverso)

        rutacarpetaresultados = IO.Path.Combine(rutacarpetaresultados, "Dudosos")
        If IO.Directory.Exists(rutacarpetaresultados) = False Then IO.Directory.CreateDirectory(rutacarpetaresultados)
        rutaCarpetaSede = IO.Path.Combine(rutacarpetaresultados, sede)
        If IO.Directory.Exists(rutaCarpetaSede) = False Then IO.Directory.CreateDirectory(rutaCarpetaSede)
        rutaCarpetaNotificador = IO.Path.Combine(rutaCarpetaSede, notificador)
        If IO.Directory.Exists(rutaCarpetaNotificador) = False Then IO.Directory.CreateDirectory(rutaCarpetaNotificador)
        rutaDestino = IO.Path.Combine(rutaCarpetaNotificador, nombreArchivo)

        ' The check matters because copying a file onto itself and then deleting it would remove
        ' the only copy. If the copy throws, the source is not deleted.
        If documento.RutaImagenAnverso <> rutaDestino Then
            SimpleLog.Log(String.Format("Copiando {0} como {1}", documento.RutaImagenAnverso, rutaDestino), False)
            FileIO.FileSystem.CopyFile(documento.RutaImagenAnverso, rutaDestino, True)
            SimpleLog.Log(String.Format("Archivo copiado. Borrando archivo origen {0}", documento.RutaImagenAnverso), False)
            IO.File.Delete(documento.RutaImagenAnverso)
            SimpleLog.Log(String.Format("Archivo borrado: {0}", documento.RutaImagenAnverso), False)
        End If
    End Sub

    Private Sub AlmacenarCheque(documento As IntnDocumentoIdentidad)
        AlmacenarDNI(documento)
    End Sub

    Private Sub AlmacenarCodigoBarras(documento As IntnDocumentoIdentidad)
        AlmacenarDNI(documento)
    End Sub

    Private Sub AlmacenarDNI(documento As IntnDocumentoIdentidad)
        Dim listadosSucios = ModOpcionesCarpetas.RutaCarpetasImagenesSinProcesar(True)

        Dim rutaCarpetaDudosos As String
        Dim nombreArchivo As String
        Dim rutaDestino As String

        nombreArchivo = IO.Path.GetFileName(documento.RutaImagenAnverso)
        rutaCarpetaDudosos = IO.Path.Combine(listadosSucios, "Dudosos")
        If IO.Directory.Exists(rutaCarpetaDudosos) = False Then IO.Directory.CreateDirectory(rutaCarpetaDudosos)
        rutaDestino = IO.Path.Combine(rutaCarpetaDudosos, nombreArchivo)

        If documento.RutaImagenAnverso <> rutaDestino Then
            FileIO.FileSystem.CopyFile(documento.RutaImagenAnverso, rutaDestino, True)
            IO.File.Delete(documento.RutaImagenAnverso)
        End If
        ' The back image is optional. When present, it goes into the same folder under its own
        ' name, with the same equality check.
        If String.IsNullOrEmpty(documento.RutaImagenReverso) = False Then
            nombreArchivo = IO.Path.GetFileName(documento.RutaImagenReverso)
            rutaDestino = IO.Path.Combine(rutaCarpetaDudosos, nombreArchivo)
            If documento.RutaImagenReverso <> rutaDestino Then
                FileIO.FileSystem.CopyFile(documento.RutaImagenReverso, rutaDestino, True)
                IO.File.Delete(documento.RutaImagenReverso)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Upper-cases both sides so the prefix test ignores letter case. An empty configured folder or
    ''' an empty path returns False.
    ''' </summary>
    Public Shared Function PathEnDudosos(path As String) As Boolean
        Dim rutaUnidadLocal = ModOpcionesCarpetas.RutaCarpetaDudosos
        If String.IsNullOrEmpty(rutaUnidadLocal) OrElse String.IsNullOrEmpty(path) Then
            Return False
        Else
            Return path.ToUpper.StartsWith(rutaUnidadLocal.ToUpper)
        End If
    End Function

End Class
