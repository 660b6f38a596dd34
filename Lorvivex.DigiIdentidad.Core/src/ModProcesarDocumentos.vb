' Turns scanned identity-document images into obmezaDocumentoIdentidad records. It starts either
' from image files in a folder (ProcesarCarpeta) or from GdPicture image handles already in memory
' (ProcesarMemoriaDesdeEscaner), and two further routines handle AcuseRecibo forms through the OMR
' models. Both identity front ends measure each image in centimetres, turn it upright, guess the
' type from its size, a barcode or pattern matching, and pair it with the following image as its
' back unless ProcesarUnaSolaCara is set, then hand the pair to ProcesarArchivo. ProcesarArchivo
' settles the type and face labels, runs the reader for that type, crops photo and signature on
' request, and rebuilds the MRZ lines through glProcesarMRZ. The public gl* fields are options
' shared by every routine, and the front ends set the size fields dAnchoCentimetros and
' dAltoCentimetros that ProcesarArchivo reads again, so their values at call time matter.
Imports Lorvivex.Data.ScanSnap.Entities
Imports Accord.Vision
Imports AForge.Core
Imports System.Data.EntityClient
Imports Lorvivex.DigiIdentidad.DeteccionTipos
Imports Lorvivex.DigiIdentidad.OMR.Acuses
Public Module ModProcesarDocumentos

    ''' <summary>
    ''' Marker in folder names. A path that contains it is read as one folder. Any other path is
    ''' first searched for its immediate subfolders whose names end with the marker, each read in
    ''' turn, and then for files of its own, all appended into one list.
    ''' </summary>
    Private Const TOKEN_IDENTIFICACION_CARPETAS As String = "B9414DC73C294F"

    Public glAsignarZonaimagen_Anverso As ZonaImagen = Nothing
    Public glAsignarZonaimagen_Reverso As ZonaImagen = Nothing
    ''' <summary>
    ''' When False, each front image is paired with the image that follows it as its back, and both
    ''' go to ProcesarArchivo together. When True, every image is processed alone, only the front
    ''' face label is set, and a result of ImagenVolteada gets one retry after a 180-degree turn.
    ''' </summary>
    Public ProcesarUnaSolaCara As Boolean = False
    ''' <summary>
    ''' In single-face mode with a forced type, tells ProcesarArchivo whether the lone image is the
    ''' front (True) or the back (False) when it sets TipoDeDocumentoAnverso.
    ''' </summary>
    Public glProcesarUnaSolaCaraAnverso As Boolean = False
    ''' <summary>
    ''' Enables handling of images larger than an ID card. ProcesarCarpeta splits them with
    ''' obmezaDividirImagen and feeds the pieces to ProcesarMemoriaDesdeEscaner, while
    ''' ProcesarMemoriaDesdeEscaner itself records such images as unknown when barcode reading is
    ''' not permitted.
    ''' </summary>
    Public glObtenerVariosDocumentos As Boolean = False
    Public glObtenerVariosDocumentosCalidad As Integer = 0
    Public glIntercalarVariosDocumentos As Boolean = False
    ''' <summary>
    ''' Forced document type; Desconocido means detect it. Any other value replaces size, barcode
    ''' and pattern detection in both front ends and is written onto the record by ProcesarArchivo.
    ''' The exception is ICAO-only mode: there, forced values other than the CodigoBarras*, Cheque,
    ''' Pasaporte, PermisoConducir, DNIAntiguo and Extranjero values are re-detected from the image
    ''' size or a barcode.
    ''' </summary>
    Public glObtenerTipoDocEspecifico As obmezaTipoDocumento = obmezaTipoDocumento.Desconocido
    ''' <summary>
    ''' Asks each reader branch of ProcesarArchivo to crop the holder's photo (ObtenerFotoDNI) and
    ''' signature (ObtenerFirmaDNI). The branch picks the image that carries the front face, which
    ''' after a detected face swap is the second handle.
    ''' </summary>
    Public glObtenerFoto As Boolean = False
    Public glObtenerFirma As Boolean = False
    Public glMostrarVentanaProgresoEscaner As Boolean = False

    ''' <summary>
    ''' Raised after a record has been added to the caller's list. On the split path of
    ''' ProcesarCarpeta, the nested ProcesarMemoriaDesdeEscaner raises it for every piece, and
    ''' ProcesarCarpeta raises it once more for the source file.
    ''' </summary>
    Public Event ElementoProcesado(value As obmezaDocumentoIdentidad)
    ''' <summary>
    ''' Raised at the start of a run with the number of files or images found. On the split path the
    ''' nested ProcesarMemoriaDesdeEscaner also raises this event, and ProcesoCompletado, inside the
    ''' outer run.
    ''' </summary>
    Public Event ProcesoIniciado(value As Integer)
    ''' <summary>
    ''' Raised with the overall result when a run reaches its end, including after a caught
    ''' exception. Cancellation through the BackgroundWorker leaves with Exit Function and skips it.
    ''' So do the early Return statements in ProcesarCarpeta after a back image fails to load.
    ''' </summary>
    Public Event ProcesoCompletado(value As Resultado)

    ''' <summary>
    ''' When True, ProcesarMemoriaDesdeEscaner releases its image handles without writing the
    ''' numbered JPEG files, so records keep only the paths it had assigned.
    ''' </summary>
    Public glObtenerSoloDatos As Boolean = False
    ''' <summary>
    ''' Reset to 300 before every file in ProcesarCarpeta and ProcesarCarpetaAcuseRecibo.
    ''' </summary>
    Public glImagenA_DPIOriginales As Integer = 300
    ''' <summary>
    ''' ICAO-only mode. ProcesarArchivo re-detects the type from size or barcode before reading,
    ''' unless a type in its exclusion list is forced. In the Extranjero branch it also lets a
    ''' forced type take over and suppresses the generic ExtranjeroA/ExtranjeroB labelling.
    ''' </summary>
    Public glLeerSoloICAO As Boolean = False
    ''' <summary>
    ''' Set while OCR is redone on an existing record. ProcesarArchivo then skips face-swap handling
    ''' through CarasAlternadas, the single-face front/back labelling of forced types and the
    ''' Extranjero pattern re-check, so the face labels already stored are kept.
    ''' </summary>
    Public glRehaciendoOCR As Boolean = False
    ''' <summary>
    ''' When False, a passport's NumeroDocumentoConfianza is set to 100 after the first decision
    ''' pass, so that field alone cannot trigger the extra OCR passes.
    ''' </summary>
    Public glObtenerNumeroSoporteconConfianza As Boolean = False
    ''' <summary>
    ''' Replaced with a fresh ProcesarMRZ on each ProcesarArchivo call that gets past type
    ''' detection, then given the finished record so it can rebuild the MRZ lines.
    ''' </summary>
    Public glProcesarMRZ As New ProcesarMRZ
    ''' <summary>
    ''' Set to True by ProcesarArchivo when a front path contains vi_front or vi_back; nothing in
    ''' this module sets it back to False.
    ''' </summary>
    Public glProcesarArchivosdeMovil As Boolean = False
    Public glObtenerObtenerSoloNumeroDocumento As Boolean = False
    Public glProcesarA4Fotocopia As Boolean = False
    ''' <summary>
    ''' In ProcesarMemoriaDesdeEscaner with two faces, the image that follows a detected passport is
    ''' skipped without being read, unless Pasaporte itself is the forced type.
    ''' </summary>
    Public glBorrarCaratulaPasaportesDuplex As Boolean = False
    ''' <summary>
    ''' Makes ProcesarArchivo return right after type and face detection, before any reader, photo,
    ''' signature or MRZ work.
    ''' </summary>
    Public glProcesarSoloDetectarTipoDoc As Boolean = False

    ''' <summary>
    ''' Collects the image files of one folder, sorted by name, into aryFi. A first call (aryFi
    ''' Nothing) takes the array as found, and later calls grow it one slot per file. If the total
    ''' is still empty afterwards, the folder is searched again with *.jpeg, *.tif, *.png and *.jpg
    ''' in turn, stopping at the first pattern that finds anything; these retries replace the array.
    ''' strTipoArchivos is ByVal, so the pattern that finally matched stays here, and
    ''' ProcesarCarpeta still picks the save format for rotated images from its own pattern.
    ''' </summary>
    Private Sub ObtenerArchivos(ByRef aryFi As System.IO.FileInfo(),
                                        directorio As String,
                                        strTipoArchivos As String)
        Dim di As New System.IO.DirectoryInfo(directorio)
        Dim auxFi As System.IO.FileInfo() = di.GetFiles(strTipoArchivos)
        ' Sorts by file name with the default culture-aware string comparer, so front and back
        ' must sort in scan order. Zero-padded names work (scan_009 before scan_010), while
        ' scan_10 sorts before scan_9 because '1' compares below '9'.
        Dim auxAllFi As Linq.IOrderedEnumerable(Of System.IO.FileInfo) = auxFi.OrderBy(Function(ByVal FileInfo As System.IO.FileInfo) FileInfo.Name)   'Ordenar los resultados
        auxFi = auxAllFi.ToArray()
        If IsNothing(aryFi) Then
            aryFi = auxFi
        Else
            ' Files are appended after those already gathered, in name order.
            ' ProcesarCarpeta pairs each front with the next file, so this order decides which
            ' images form a front and back.
            For ri As Integer = 0 To auxFi.Count - 1
                ' Grows the array by one: with 3 entries, ReDim Preserve aryFi(3) gives indexes 0
                ' to 3 and the new file goes in index 3.
                ReDim Preserve aryFi(aryFi.Length)
                aryFi(aryFi.Length - 1) = auxFi(ri)
            Next
        End If
        ' The fallback runs only when nothing at all was gathered. If earlier subfolders supplied
        ' files, an empty parent folder is not searched with the other patterns.
        If aryFi.Length = 0 Then
            strTipoArchivos = "*.jpeg"
            aryFi = di.GetFiles(strTipoArchivos).OrderBy(Function(ByVal FileInfo As System.IO.FileInfo) FileInfo.Name).ToArray()
        End If
        If aryFi.Length = 0 Then
            strTipoArchivos = "*.tif"
            aryFi = di.GetFiles(strTipoArchivos).OrderBy(Function(ByVal FileInfo As System.IO.FileInfo) FileInfo.Name).ToArray()
        End If
        If aryFi.Length = 0 Then
            strTipoArchivos = "*.png"
            aryFi = di.GetFiles(strTipoArchivos).OrderBy(Function(ByVal FileInfo As System.IO.FileInfo) FileInfo.Name).ToArray()
        End If
        If aryFi.Length = 0 Then
            strTipoArchivos = "*.jpg"
            aryFi = di.GetFiles(strTipoArchivos).OrderBy(Function(ByVal FileInfo As System.IO.FileInfo) FileInfo.Name).ToArray()
        End If
    End Sub

    ''' <summary>
    ''' Procesar Carpeta con todos los documentos
    ''' </summary>
    ''' <param name="strTipoArchivos">*.tif  *.jpg   *.pdf</param>
    Public Function ProcesarCarpeta(ByRef gDocumentosProcesados As List(Of IntnDocumentoIdentidad),
                                    Optional ByVal strCarpeta As String = "",
                                    Optional ByVal strTipoArchivos As String = "*.TIF",
                                    Optional sBackWorker As System.ComponentModel.BackgroundWorker = Nothing,
                                    Optional ChapuNotificarScanSnapDigitalizarProgress As Integer = 0) As Resultado

        ' Walks the sorted file list with a manual index, archivos, which each branch may advance
        ' by one when it consumes a back image, or step back by one when a back turns out to be
        ' another front. For that reason the loop below is a While and not a For. Every record
        ' ends in gDocumentosProcesados. Each later step overwrites resultadoGeneral, so the value
        ' returned mostly reflects the last file handled, not the worst one.
        Dim DocIdentidad As New obmezaDocumentoIdentidad
        Dim arrFi As System.IO.FileInfo() = Nothing
        Dim vDirectory As IEnumerable(Of String)

        Dim intAnverso As Integer = 0
        Dim TipoDoc As obmezaTipoDocumento = obmezaTipoDocumento.Desconocido
        Dim obmezaFiltros As New obmezaFiltrosImagen
        ' Declared outside the loop, so a type found by reading a barcode on one large front
        ' survives into later iterations. The back step reuses it instead of reading a barcode
        ' again unless it is still NoEsDocumentodeIdentidad.
        Dim TipoDocumentoTamaño As obmezaTipoDocumento = obmezaTipoDocumento.NoEsDocumentodeIdentidad
        Dim blnHayPermisoCodigoBarras As Boolean = False
        Dim resultadoGeneral As New Resultado With {.Codigo = EResultado.Correcto}

        Try
            ' An empty folder argument falls back to the configured temporary folder; if that is
            ' empty too, the run stops at once with ErrorRutas and without any event.
            If strCarpeta = "" Then
                strCarpeta = Configuracion.Configuracion.RutaCarpetaTemporal
                If strCarpeta = "" Then
                    resultadoGeneral.Codigo = EResultado.ErrorRutas
                    resultadoGeneral.Texto = "Error en la configuración de la carpeta Temporal. Revise Config.xml"
                    Return resultadoGeneral
                End If
            End If


            ' With the marker in the path, only that folder is read. Otherwise matching subfolders
            ' come first, in the order GetDirectories returns them, and the parent's own files are
            ' appended last.
            If strCarpeta.Contains(TOKEN_IDENTIFICACION_CARPETAS) Then

                ObtenerArchivos(arrFi, strCarpeta, strTipoArchivos)

            Else

                'Obtenemos primero todas las subcarpetas con el token identificador
                vDirectory = From x As String In IO.Directory.GetDirectories(strCarpeta) Where x.EndsWith(TOKEN_IDENTIFICACION_CARPETAS)
                ' vDirectory is a deferred LINQ query, so Count and each indexed access enumerate
                ' the directory again.
                For i As Integer = 0 To vDirectory.Count - 1
                    'Para cada carpeta identificada, añadimos los archivos
                    ObtenerArchivos(arrFi, vDirectory(i), strTipoArchivos)
                Next

                'Lanzamos una última búsqueda en la carpeta clásica
                ObtenerArchivos(arrFi, strCarpeta, strTipoArchivos)
            End If

            Dim objIdentidad As New obmezaIdentidad()
            ' Barcode permission is read once per run and reused for every large front image; the
            ' back step in this function checks it again separately.
            blnHayPermisoCodigoBarras = objIdentidad.Configuracion.ComprobarPermisoLecturaCodigosBarras()

            If Not IsNothing(arrFi) Then
                RaiseEvent ProcesoIniciado(arrFi.Length)
                Dim archivos As Integer = 0
                Dim porcentaje As Integer
                If Not sBackWorker Is Nothing AndAlso sBackWorker.WorkerReportsProgress = True Then
                    ' The first report carries the file count plus the caller's offset, not a
                    ' percentage: 12 files with an offset of 0 report 12. Later reports send
                    ' percentages with the same offset.
                    sBackWorker.ReportProgress(arrFi.Length + ChapuNotificarScanSnapDigitalizarProgress)
                End If
                ' archivos is advanced inside the branches, not by the loop. GetUpperBound(0) is
                ' Length - 1, so an empty array skips the loop entirely.
                While archivos <= arrFi.GetUpperBound(0)
                    ' Cancellation leaves at once. Images of the current iteration have not been
                    ' loaded yet, and no ProcesoCompletado event is raised.
                    If Not sBackWorker Is Nothing AndAlso sBackWorker.CancellationPending = True Then
                        Exit Function
                    End If

                    ' The shared handles are zeroed first, so paths that never open a back pass 0
                    ' as the back to ProcesarArchivo and the releases at the end of the iteration.
                    ImagenCaraA = 0
                    ImagenCaraB = 0
                    ImagenCaraA = oGdPictureImaging.CreateGdPictureImageFromFile(arrFi(archivos).FullName)
                    ' A file that cannot be loaded is skipped. The error stays in resultadoGeneral
                    ' only until a later file overwrites it with its own result.
                    If Not oGdPictureImaging.GetStat() = GdPicture9.GdPictureStatus.OK Then
                        resultadoGeneral.Codigo = EResultado.ErrorImagen
                        resultadoGeneral.Texto = "Error de Imagen. Error en el archivo " & arrFi(archivos).FullName & vbCr & oGdPictureImaging.GetStat().ToString
                        archivos = archivos + 1
                        Continue While
                    End If

                    DocIdentidad = New obmezaDocumentoIdentidad
                    If glObtenerTipoDocEspecifico = obmezaTipoDocumento.Desconocido Then DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Desconocido

                    'Antes de empezar a procesar Obtenemos los dpl originales de los archivos
                    glImagenA_DPIOriginales = 300
                    DocIdentidad.RutaImagenAnverso = arrFi(archivos).FullName
                    ' Physical size in centimetres from the image's inches, read before
                    ' Ajustar_300Dpi resamples it. A card scanned as 3.37 x 2.13 in gives about
                    ' 8.56 x 5.41 cm. These shared fields drive every size test below, and
                    ' ProcesarArchivo reads them again.
                    dAnchoCentimetros = oGdPictureImaging.GetWidthInches(ImagenCaraA) * 2.54
                    dAltoCentimetros = oGdPictureImaging.GetHeightInches(ImagenCaraA) * 2.54

                    obmezaFiltros.Ajustar_300Dpi(ImagenCaraA)
                    ' Split path: an image larger than an ID card is cut into document images that
                    ' are processed through ProcesarMemoriaDesdeEscaner instead of the
                    ' classification below.
                    If glObtenerVariosDocumentos AndAlso EsTamannoMasGrandeDocTarjetaDNI(dAnchoCentimetros, dAltoCentimetros) Then
                        Dim objObmezaDividirImagen As New obmezaDividirImagen
                        objObmezaDividirImagen._ImageId_A = ImagenCaraA
                        objObmezaDividirImagen.DistinguirUnSoloPasaporte = False
                        ' In two-face mode the next file is taken as the back before splitting, so
                        ' both faces are cut together. If the front was the last file, only the
                        ' front is split.
                        If ProcesarUnaSolaCara = False Then
                            archivos = archivos + 1
                            If archivos > arrFi.GetUpperBound(0) Then
                                'Salir
                            Else
                                ImagenCaraB = oGdPictureImaging.CreateGdPictureImageFromFile(arrFi(archivos).FullName)
                                ' Besides OK, a status of InvalidGdPictureImage is let through.
                                ' Any other failure releases both handles and ends the whole run
                                ' with Return, which skips ProcesoCompletado.
                                If Not oGdPictureImaging.GetStat() = GdPicture9.GdPictureStatus.OK AndAlso Not oGdPictureImaging.GetStat() = GdPicture9.GdPictureStatus.InvalidGdPictureImage Then
                                    resultadoGeneral.Codigo = EResultado.ErrorImagen
                                    resultadoGeneral.Texto = "Error de Imagen. Error en el archivo " & arrFi(archivos).FullName & vbCr & oGdPictureImaging.GetStat().ToString
                                    oGdPictureImaging.ReleaseGdPictureImage(ImagenCaraA)
                                    oGdPictureImaging.ReleaseGdPictureImage(ImagenCaraB)
                                    Return resultadoGeneral
                                End If
                                obmezaFiltros.Ajustar_300Dpi(ImagenCaraB)
                                DocIdentidad.RutaImagenReverso = arrFi(archivos).FullName
                                If DocIdentidad.RutaImagenReverso <> "" Then
                                    objObmezaDividirImagen._ImageId_B = ImagenCaraB
                                End If
                            End If
                        End If
                        ' Fills ArrayImagenes with the image handles that are then read one by
                        ' one, and replaces the run result with the split's own Resultado.
                        resultadoGeneral = objObmezaDividirImagen.ObtenerArrayImagenes_DividirArchivo()
                        ' salir starts True, so a failed split falls through to recording an
                        ' unknown document. resultadoGeneral is then reset to Correcto, so one bad
                        ' split does not mark the whole run as failed.
                        Dim salir As Boolean = True
                        If resultadoGeneral.Codigo = EResultado.Correcto Then
                            salir = False
                            ' No pieces found. An image bigger than any known document is recorded
                            ' as unknown. Otherwise the original front, and the back in two-face
                            ' mode, are passed on unsplit as a one- or two-element array.
                            If IsNothing(objObmezaDividirImagen.ArrayImagenes) Then
                                If EsTamannoMasGrandeDocConocido(dAnchoCentimetros, dAltoCentimetros) = True Then
                                    salir = True
                                Else
                                    ReDim objObmezaDividirImagen.ArrayImagenes(0)
                                    objObmezaDividirImagen.ArrayImagenes(0) = ImagenCaraA
                                    If ProcesarUnaSolaCara = False Then
                                        ReDim Preserve objObmezaDividirImagen.ArrayImagenes(1)
                                        objObmezaDividirImagen.ArrayImagenes(1) = ImagenCaraB
                                    End If
                                End If
                            End If
                        End If
                        If salir = True Then
                            DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Desconocido
                            DocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.Desconocido
                            DocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.Desconocido
                            gDocumentosProcesados.Add(DocIdentidad)
                            resultadoGeneral.Codigo = EResultado.Correcto
                            oGdPictureImaging.ReleaseGdPictureImage(ImagenCaraA)
                            oGdPictureImaging.ReleaseGdPictureImage(ImagenCaraB)
                        Else
                            ' Source path without its extension. ProcesarMemoriaDesdeEscaner
                            ' appends _NNN.jpg to it for every piece, so the pieces are written
                            ' beside the source file.
                            Dim RutaImg As String = System.IO.Path.GetFileNameWithoutExtension(DocIdentidad.RutaImagenAnverso)
                            RutaImg = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(DocIdentidad.RutaImagenAnverso), RutaImg)
                            Dim CuentaPrevia As Integer = gDocumentosProcesados.Count
                            resultadoGeneral = ProcesarMemoriaDesdeEscaner(gDocumentosProcesados, objObmezaDividirImagen.ArrayImagenes, RutaImg, Nothing)
                            oGdPictureImaging.ReleaseGdPictureImage(ImagenCaraA)
                            ' The source front file is deleted once its pieces have been
                            ' processed. The back file is deleted too, except when only one
                            ' passport was cut: then the -1 here and the +1 below leave archivos
                            ' on the back's index, and the next iteration reads that file as a new
                            ' front.
                            Kill(DocIdentidad.RutaImagenAnverso)
                            If objObmezaDividirImagen.RecortadoSoloUnPasaporte Then  'Solo se recortó un pasaporte
                                archivos = archivos - 1
                                oGdPictureImaging.ReleaseGdPictureImage(ImagenCaraB)
                            ElseIf Not DocIdentidad.RutaImagenReverso = "" Then
                                oGdPictureImaging.ReleaseGdPictureImage(ImagenCaraB)
                                Kill(DocIdentidad.RutaImagenReverso)
                            End If
                            ' ElementoProcesado below reports the first entry this split added to
                            ' gDocumentosProcesados, read back through CType.
                            If gDocumentosProcesados.Count > CuentaPrevia Then DocIdentidad = CType(gDocumentosProcesados.Item(CuentaPrevia), obmezaDocumentoIdentidad)
                        End If

                        If Not sBackWorker Is Nothing AndAlso sBackWorker.WorkerReportsProgress = True Then
                            ' archivos is the index of the last file used. With 8 files and
                            ' archivos at 1, the ratio gives 12.5, and CInt rounds halves to even,
                            ' so the report is 12 plus the offset.
                            porcentaje = CInt((archivos / arrFi.Length) * 100)
                            sBackWorker.ReportProgress(porcentaje + ChapuNotificarScanSnapDigitalizarProgress)
                        End If
                        archivos = archivos + 1
                        RaiseEvent ElementoProcesado(DocIdentidad)
                    Else
                        ' Automatic detection. A forced type skips all of this and is copied onto
                        ' the record further down.
                        If glObtenerTipoDocEspecifico = obmezaTipoDocumento.Desconocido Then
                            If dAnchoCentimetros < dAltoCentimetros Then
                                ' A portrait image of vertical passport size, whole or an A5 scan
                                ' cut short, is a passport at once unless it also matches the
                                ' Avision A5 size. The jump skips every rotation below, so such a
                                ' passport is read as scanned.
                                If (EsPasaporteVerticalSinRecortar(dAnchoCentimetros, dAltoCentimetros) OrElse EsPasaporteVerticalA5MalRecortado(dAnchoCentimetros, dAltoCentimetros)) Then
                                    If Not EsTamannoLamparaAvisionA5(dAnchoCentimetros, dAltoCentimetros) Then
                                        DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Pasaporte
                                        GoTo Sigue
                                    End If
                                End If
                            End If

                            ' True for landscape images, which are never rotated in this branch.
                            ' For a passport that jumped ahead it keeps its default False.
                            Dim giradaBonita As Boolean = False
                            If dAnchoCentimetros > dAltoCentimetros Then
                                giradaBonita = True
                            End If
                            If dAnchoCentimetros < dAltoCentimetros Then
                                ' Portrait images whose size already matches a known layout,
                                ' including horizontal passport sizes, are left alone here. Any
                                ' other portrait image is turned a quarter and marked as a
                                ' passport.
                                If EsTamannoMasGrandeDocConocido(dAnchoCentimetros, dAltoCentimetros) OrElse EsTamannoLamparaFujitsuFi6x(dAnchoCentimetros, dAltoCentimetros) OrElse
                                    EsTamannoLamparaAvisionA5(dAnchoCentimetros, dAltoCentimetros) OrElse
                                    DetectarTipoPorTamaño(dAnchoCentimetros, dAltoCentimetros) <> obmezaTipoDocumento.Desconocido OrElse
                                    (EsPasaporteHorizontalSinRecortar(dAnchoCentimetros, dAltoCentimetros) OrElse EsPasaportehorintalA5MalRecortado(dAnchoCentimetros, dAltoCentimetros)) Then

                                ElseIf giradaBonita = False Then
                                    ' Rotate 90 degrees clockwise
                                    oGdPictureImaging.Rotate(ImagenCaraA, Drawing.RotateFlipType.Rotate90FlipNone)
                                    ' Only the exact lowercase patterns *.jpg and *.jpeg make the
                                    ' turned image be saved as JPEG at quality 100. Any other
                                    ' pattern, including the default *.TIF, rewrites the file as
                                    ' CCITT4 TIFF. The file is overwritten in place, so the new
                                    ' orientation persists on disk.
                                    If strTipoArchivos = "*.jpg" OrElse strTipoArchivos = "*.jpeg" Then
                                        oGdPictureImaging.SaveAsJPEG(ImagenCaraA, arrFi(archivos).FullName, 100)
                                        If Not oGdPictureImaging.GetStat = GdPicture9.GdPictureStatus.OK Then
                                            ' When the original cannot be overwritten, the turned
                                            ' image goes to a copy named with _rotada before the
                                            ' extension. The front handle is then reloaded from
                                            ' that copy and RutaImagenAnverso points to it from
                                            ' here on.
                                            Dim JPGAux As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(arrFi(archivos).FullName), System.IO.Path.GetFileNameWithoutExtension(arrFi(archivos).FullName) & "_rotada" & arrFi(archivos).Extension)
                                            oGdPictureImaging.SaveAsJPEG(ImagenCaraA, JPGAux, 100)
                                            If Not oGdPictureImaging.GetStat = GdPicture9.GdPictureStatus.OK Then
                                                ' If the copy cannot be written either, the error is
                                                ' recorded and work goes on with the turned image in
                                                ' memory. RotacionCaraA and the path are left
                                                ' unchanged, while the sizes below are still
                                                ' swapped.
                                                resultadoGeneral.Codigo = EResultado.ErrorImagen
                                                resultadoGeneral.Texto = oGdPictureImaging.GetStat().ToString + ". No se ha podido Rotar la Imagen"
                                            Else
                                                oGdPictureImaging.ReleaseGdPictureImage(ImagenCaraA)
                                                ImagenCaraA = oGdPictureImaging.CreateGdPictureImageFromFile(JPGAux)
                                                DocIdentidad.RutaImagenAnverso = JPGAux
                                                ' RotacionCaraA keeps the total turn modulo 360: 0
                                                ' becomes 90, and 270 would wrap to 0.
                                                intAnverso = (DocIdentidad.RotacionCaraA + 90) Mod 360
                                                DocIdentidad.RotacionCaraA = intAnverso
                                            End If
                                        Else
                                            intAnverso = (DocIdentidad.RotacionCaraA + 90) Mod 360
                                            DocIdentidad.RotacionCaraA = intAnverso
                                        End If
                                    Else
                                        oGdPictureImaging.SaveAsTIFF(ImagenCaraA, arrFi(archivos).FullName, GdPicture9.TiffCompression.TiffCompressionCCITT4)
                                        If Not oGdPictureImaging.GetStat = GdPicture9.GdPictureStatus.OK Then
                                            ' The copy's name is formed by replacing ".tif" with
                                            ' "_rotada.tif" anywhere in the full path, so the
                                            ' match depends on that exact lowercase text.
                                            Dim JPGAux As String = arrFi(archivos).FullName.Replace(".tif", "_rotada.tif")
                                            oGdPictureImaging.SaveAsTIFF(ImagenCaraA, JPGAux)
                                            If Not oGdPictureImaging.GetStat = GdPicture9.GdPictureStatus.OK Then
                                                resultadoGeneral.Codigo = EResultado.ErrorImagen
                                                resultadoGeneral.Texto = oGdPictureImaging.GetStat().ToString + ". No se ha podido Rotar la Imagen"
                                            Else
                                                oGdPictureImaging.ReleaseGdPictureImage(ImagenCaraA)
                                                ImagenCaraA = oGdPictureImaging.CreateGdPictureImageFromFile(JPGAux)
                                                DocIdentidad.RutaImagenAnverso = JPGAux
                                                intAnverso = (DocIdentidad.RotacionCaraA + 90) Mod 360
                                                DocIdentidad.RotacionCaraA = intAnverso
                                            End If
                                        Else
                                            intAnverso = (DocIdentidad.RotacionCaraA + 90) Mod 360
                                            DocIdentidad.RotacionCaraA = intAnverso
                                        End If
                                    End If
                                    ' The old height becomes the width and the old width the
                                    ' new height, both exact: 8.56 x 12.7 becomes 12.7 x 8.56.
                                    ' Every later size test sees these values.
                                    Dim auxiliar As Double = dAltoCentimetros
                                    dAltoCentimetros = dAnchoCentimetros
                                    dAnchoCentimetros = auxiliar
                                    ' Marking the page as a passport sends it to ProcesarArchivo
                                    ' alone, and keeps the next file as the next front.
                                    DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Pasaporte
                                End If
                            End If
                            'Verificamos si es Pasaporte por su tamaño
Sigue:
                            ' Second pass for anything not yet a passport: portrait images that
                            ' are neither larger than a known document nor lamp-sized are turned
                            ' upright the same way.
                            If DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Pasaporte Then
                            ElseIf Not EsTamannoMasGrandeDocConocido(dAnchoCentimetros, dAltoCentimetros) Then
                                If Not EsTamannoLamparaFujitsuFi6x(dAnchoCentimetros, dAltoCentimetros) Then
                                    If Not EsTamannoLamparaAvisionA5(dAnchoCentimetros, dAltoCentimetros) Then
                                        ' Reached by portrait images that matched a known size in
                                        ' the first test, such as a card DetectarTipoPorTamaño
                                        ' recognises. They get the same 90-degree turn, save and
                                        ' fallback, and size swap, but are not marked as
                                        ' passports.
                                        If giradaBonita = False Then
                                            ' Rotate 90 degrees clockwise
                                            oGdPictureImaging.Rotate(ImagenCaraA, Drawing.RotateFlipType.Rotate90FlipNone)
                                            If strTipoArchivos = "*.jpg" OrElse strTipoArchivos = "*.jpeg" Then
                                                oGdPictureImaging.SaveAsJPEG(ImagenCaraA, arrFi(archivos).FullName, 100)
                                                If Not oGdPictureImaging.GetStat = GdPicture9.GdPictureStatus.OK Then
                                                    Dim JPGAux As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(arrFi(archivos).FullName), System.IO.Path.GetFileNameWithoutExtension(arrFi(archivos).FullName) & "_rotada" & arrFi(archivos).Extension)
                                                    oGdPictureImaging.SaveAsJPEG(ImagenCaraA, JPGAux, 100)
                                                    If Not oGdPictureImaging.GetStat = GdPicture9.GdPictureStatus.OK Then
                                                        resultadoGeneral.Codigo = EResultado.ErrorImagen
                                                        resultadoGeneral.Texto = oGdPictureImaging.GetStat().ToString + ". No se ha podido Rotar la Imagen"
                                                    Else
                                                        oGdPictureImaging.ReleaseGdPictureImage(ImagenCaraA)
                                                        ImagenCaraA = oGdPictureImaging.CreateGdPictureImageFromFile(JPGAux)
                                                        DocIdentidad.RutaImagenAnverso = JPGAux
                                                        intAnverso = (DocIdentidad.RotacionCaraA + 90) Mod 360
                                                        DocIdentidad.RotacionCaraA = intAnverso
                                                    End If
                                                Else
                                                    intAnverso = (DocIdentidad.RotacionCaraA + 90) Mod 360
                                                    DocIdentidad.RotacionCaraA = intAnverso
                                                End If
                                            Else
                                                oGdPictureImaging.SaveAsTIFF(ImagenCaraA, arrFi(archivos).FullName, GdPicture9.TiffCompression.TiffCompressionCCITT4)
                                                If Not oGdPictureImaging.GetStat = GdPicture9.GdPictureStatus.OK Then
                                                    Dim JPGAux As String = arrFi(archivos).FullName.Replace(".tif", "_rotada.tif")
                                                    oGdPictureImaging.SaveAsTIFF(ImagenCaraA, JPGAux)
                                                    If Not oGdPictureImaging.GetStat = GdPicture9.GdPictureStatus.OK Then
                                                        resultadoGeneral.Codigo = EResultado.ErrorImagen
                                                        resultadoGeneral.Texto = oGdPictureImaging.GetStat().ToString + ". No se ha podido Rotar la Imagen"
                                                    Else
                                                        oGdPictureImaging.ReleaseGdPictureImage(ImagenCaraA)
                                                        ImagenCaraA = oGdPictureImaging.CreateGdPictureImageFromFile(JPGAux)
                                                        DocIdentidad.RutaImagenAnverso = JPGAux
                                                        intAnverso = (DocIdentidad.RotacionCaraA + 90) Mod 360
                                                        DocIdentidad.RotacionCaraA = intAnverso
                                                    End If
                                                Else
                                                    intAnverso = (DocIdentidad.RotacionCaraA + 90) Mod 360
                                                    DocIdentidad.RotacionCaraA = intAnverso
                                                End If
                                            End If
                                            Dim auxiliar As Double = dAltoCentimetros
                                            dAltoCentimetros = dAnchoCentimetros
                                            dAnchoCentimetros = auxiliar
                                        End If
                                    End If
                                End If
                            End If

                            ' Size-based typing for everything that is not a passport.
                            ' TipoDocumentoTamaño is reset to NoEsDocumentodeIdentidad for each
                            ' large page before any barcode check.
                            If DocIdentidad.TipoDeDocumento <> obmezaTipoDocumento.Pasaporte Then
                                'Ahora sabiendo que su tamaño por encima del tamaño DIN A4, si no se ha detectado el Pasaporte, buscamos el código de barras
                                If EsTamannoMasGrandeDocConocido(dAnchoCentimetros, dAltoCentimetros) = True Then
                                    TipoDocumentoTamaño = obmezaTipoDocumento.NoEsDocumentodeIdentidad
                                    If blnHayPermisoCodigoBarras Then
                                        'Si es un código de Barras Detectamos su tamaño
                                        Dim CodBarras As New Obtener_CodigoBarras()
                                        CodBarras.ImageIDOriginal = ImagenCaraA
                                        DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Desconocido
                                        CodBarras.ResDocIdentidad = DocIdentidad
                                        TipoDocumentoTamaño = CodBarras.DetectarTipoCodBarras()
                                    End If
                                    ' Without barcode permission, or when no barcode type was
                                    ' found, the page is marked NoEsDocumentodeIdentidad. A found
                                    ' barcode type stays in TipoDocumentoTamaño for the back step,
                                    ' and DocIdentidad keeps whatever type it holds after the
                                    ' barcode call.
                                    If TipoDocumentoTamaño = obmezaTipoDocumento.NoEsDocumentodeIdentidad OrElse blnHayPermisoCodigoBarras = False Then
                                        DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.NoEsDocumentodeIdentidad
                                    End If
                                ElseIf EsTamannoLamparaFujitsuFi6x(dAnchoCentimetros, dAltoCentimetros) OrElse EsTamannoLamparaAvisionA5(dAnchoCentimetros, dAltoCentimetros) Then
                                    Dim objDectary As New obmezaDetectarCarasBlancoNegras
                                    objDectary._ImageId = ImagenCaraA
                                    If objDectary.Detectar_CaraVacia() Then
                                        DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.NoEsDocumentodeIdentidad
                                        DocIdentidad.NumeroDocumento = "Imagen sin documento"
                                    Else
                                        DocIdentidad.TipoDeDocumento = DetectarTipoPorTamaño(dAnchoCentimetros, dAltoCentimetros)
                                    End If
                                Else
                                    If dAnchoCentimetros < dAltoCentimetros Then
                                        If EsTamannoMasGrandeDocConocido(dAnchoCentimetros, dAltoCentimetros) = False Then
                                            ' Same rotate, save and size-swap sequence as above,
                                            ' for any portrait image still left at this point.
                                            If giradaBonita = False Then
                                                ' Rotate 90 degrees clockwise
                                                oGdPictureImaging.Rotate(ImagenCaraA, Drawing.RotateFlipType.Rotate90FlipNone)
                                                If strTipoArchivos = "*.jpg" OrElse strTipoArchivos = "*.jpeg" Then
                                                    oGdPictureImaging.SaveAsJPEG(ImagenCaraA, arrFi(archivos).FullName, 100)
                                                    If Not oGdPictureImaging.GetStat = GdPicture9.GdPictureStatus.OK Then
                                                        Dim JPGAux As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(arrFi(archivos).FullName), System.IO.Path.GetFileNameWithoutExtension(arrFi(archivos).FullName) & "_rotada" & arrFi(archivos).Extension)
                                                        oGdPictureImaging.SaveAsJPEG(ImagenCaraA, JPGAux, 100)
                                                        If Not oGdPictureImaging.GetStat = GdPicture9.GdPictureStatus.OK Then
                                                            resultadoGeneral.Codigo = EResultado.ErrorImagen
                                                            resultadoGeneral.Texto = oGdPictureImaging.GetStat().ToString + ". No se ha podido Rotar la Imagen"
                                                        Else
                                                            oGdPictureImaging.ReleaseGdPictureImage(ImagenCaraA)
                                                            ImagenCaraA = oGdPictureImaging.CreateGdPictureImageFromFile(JPGAux)
                                                            DocIdentidad.RutaImagenAnverso = JPGAux
                                                            intAnverso = (DocIdentidad.RotacionCaraA + 90) Mod 360
                                                            DocIdentidad.RotacionCaraA = intAnverso
                                                        End If
                                                    Else
                                                        intAnverso = (DocIdentidad.RotacionCaraA + 90) Mod 360
                                                        DocIdentidad.RotacionCaraA = intAnverso
                                                    End If
                                                Else
                                                    oGdPictureImaging.SaveAsTIFF(ImagenCaraA, arrFi(archivos).FullName, GdPicture9.TiffCompression.TiffCompressionCCITT4)
                                                    If Not oGdPictureImaging.GetStat = GdPicture9.GdPictureStatus.OK Then
                                                        Dim JPGAux As String = arrFi(archivos).FullName.Replace(".tif", "_rotada.tif")
                                                        oGdPictureImaging.SaveAsTIFF(ImagenCaraA, JPGAux)
                                                        If Not oGdPictureImaging.GetStat = GdPicture9.GdPictureStatus.OK Then
                                                            resultadoGeneral.Codigo = EResultado.ErrorImagen
                                                            resultadoGeneral.Texto = oGdPictureImaging.GetStat().ToString + ". No se ha podido Rotar la Imagen"
                                                        Else
                                                            oGdPictureImaging.ReleaseGdPictureImage(ImagenCaraA)
                                                            ImagenCaraA = oGdPictureImaging.CreateGdPictureImageFromFile(JPGAux)
                                                            DocIdentidad.RutaImagenAnverso = JPGAux
                                                            intAnverso = (DocIdentidad.RotacionCaraA + 90) Mod 360
                                                            DocIdentidad.RotacionCaraA = intAnverso
                                                        End If
                                                    Else
                                                        intAnverso = (DocIdentidad.RotacionCaraA + 90) Mod 360
                                                        DocIdentidad.RotacionCaraA = intAnverso
                                                    End If
                                                End If
                                                Dim auxiliar As Double = dAltoCentimetros
                                                dAltoCentimetros = dAnchoCentimetros
                                                dAnchoCentimetros = auxiliar
                                            End If
                                        End If
                                    End If
                                    ' Type from the now upright size.
                                    DocIdentidad.TipoDeDocumento = DetectarTipoPorTamaño(dAnchoCentimetros, dAltoCentimetros)

                                    'Si es DNI o Pasaporte directamente no es
                                    If DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Pasaporte Then
                                        ' A size-based passport under 12.4 x 10.3 cm may also be
                                        ' one of the larger ID cards named in the existing remark.
                                        ' A 12.0 x 8.5 cm page is checked by pattern; a 12.5 x 8.8
                                        ' cm page stays a passport unchecked.
                                        If dAnchoCentimetros < 12.4 AndAlso dAltoCentimetros < 10.3 Then   'Caso particular de pasaportes francés, aleman y rumano. Acabamos de detectar alguno de ellos por tamaño.
                                            Dim resultadoAuxiliar As New Resultado
                                            ' The handles go through local copies that are written
                                            ' back afterwards, so whatever DetectarTipoPatron
                                            ' leaves in them becomes the current front and back.
                                            Dim imagenAux As Integer = ImagenCaraA
                                            Dim auximagenB As Integer = ImagenCaraB
                                            resultadoAuxiliar = DetectarTipoPatron(DocIdentidad, imagenAux, auximagenB)       'Caso particular de pasaportes francés, aleman y rumano. Acabamos de detectar alguno de ellos por tamaño.
                                            ImagenCaraB = auximagenB
                                            ImagenCaraA = imagenAux
                                            ' The page stays a passport unless the pattern check
                                            ' succeeds and labels the front as one of the three ID
                                            ' card faces listed, in which case the detected type
                                            ' is kept.
                                            If resultadoAuxiliar.Codigo > EResultado.Correcto OrElse DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Desconocido OrElse
                                                (DocIdentidad.TipoDeDocumentoAnverso <> obmezaTipoCarasDocumento.IDFranciaCaraA AndAlso DocIdentidad.TipoDeDocumentoAnverso <> obmezaTipoCarasDocumento.IDAlemaniaAntiguoCaraA AndAlso DocIdentidad.TipoDeDocumentoAnverso <> obmezaTipoCarasDocumento.IDRumaniaCaraA) Then
                                                DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Pasaporte
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            DocIdentidad.TipoDeDocumento = glObtenerTipoDocEspecifico
                        End If
                        ' Initial front-face label from the type. Passports start as
                        ' PasaporteEspanol, and ProcesarArchivo later changes the label by issuing
                        ' country.
                        Select Case DocIdentidad.TipoDeDocumento
                            Case obmezaTipoDocumento.Pasaporte
                                DocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.PasaporteEspanol
                            Case obmezaTipoDocumento.DNIAntiguo
                                DocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.DNIAntiguoCaraA
                            Case obmezaTipoDocumento.NoEsDocumentodeIdentidad
                                DocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.NoEsDocumentodeIdentidad
                            Case obmezaTipoDocumento.DNI
                                ' On this path RutaImagenReverso is still empty, so in two-face
                                ' mode the OCR test also runs and decides whether the first image
                                ' shows DNICaraA or DNICaraB.
                                If (ProcesarUnaSolaCara = True AndAlso glObtenerTipoDocEspecifico = obmezaTipoDocumento.Desconocido) _
                                    OrElse (ProcesarUnaSolaCara = False AndAlso String.IsNullOrEmpty(DocIdentidad.RutaImagenReverso)) Then
                                    Dim esA As Boolean = False
                                    Dim objDetectarCaraB As New DetectarSiAnversoReversoCara
                                    objDetectarCaraB.OCrDetectar_EsCaraB(ImagenCaraA, esA)
                                    If esA = True Then
                                        DocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.DNICaraA
                                    Else
                                        DocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.DNICaraB
                                    End If
                                Else
                                    DocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.DNICaraA
                                End If
                            Case obmezaTipoDocumento.eDNI
                        End Select
                        ' Passports are read from the front image alone. The next file is not
                        ' consumed, so it becomes the next front.
                        If DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Pasaporte Then
                            resultadoGeneral = ProcesarArchivo(DocIdentidad, ImagenCaraA)
                        ElseIf ProcesarUnaSolaCara = True Then
                            If DocIdentidad.TipoDeDocumento <> obmezaTipoDocumento.NoEsDocumentodeIdentidad Then
                                resultadoGeneral = ProcesarArchivo(DocIdentidad, ImagenCaraA, ImagenCaraB)
                                If resultadoGeneral.Codigo = EResultado.ImagenVolteada Then
                                    Dim rotar As New RotarDocumentoidentidad(DocIdentidad, True)
                                    resultadoGeneral = rotar.RotarCara180Grados(ImagenCaraA)

                                    resultadoGeneral = ProcesarArchivo(DocIdentidad, ImagenCaraA, ImagenCaraB)
                                End If
                            End If
                        Else
                            ' Two-face mode: the next file becomes the back.
                            archivos = archivos + 1
                            If archivos > arrFi.GetUpperBound(0) Then
                                ' No file left. The front is read alone, added and reported, and
                                ' the loop ends; this path sets no NumOrden and reports no
                                ' progress.
                                resultadoGeneral = ProcesarArchivo(DocIdentidad, ImagenCaraA, ImagenCaraB)
                                oGdPictureImaging.ReleaseGdPictureImage(ImagenCaraA)
                                gDocumentosProcesados.Add(DocIdentidad)
                                RaiseEvent ElementoProcesado(DocIdentidad)
                                Exit While
                            Else
                                ' A back that fails to load releases the front and ends the whole
                                ' run with Return, skipping ProcesoCompletado; records gathered so
                                ' far stay in the list.
                                ImagenCaraB = oGdPictureImaging.CreateGdPictureImageFromFile(arrFi(archivos).FullName)
                                If Not oGdPictureImaging.GetStat() = GdPicture9.GdPictureStatus.OK Then
                                    resultadoGeneral.Codigo = EResultado.ErrorImagen
                                    resultadoGeneral.Texto = "Error de Imagen. Error en el archivo " & arrFi(archivos).FullName & vbCr & oGdPictureImaging.GetStat().ToString
                                    oGdPictureImaging.ReleaseGdPictureImage(ImagenCaraA)
                                    Return resultadoGeneral
                                End If
                                obmezaFiltros.Ajustar_300Dpi(ImagenCaraB)
                                DocIdentidad.RutaImagenReverso = arrFi(archivos).FullName
                                'Decidir a que documento Pasamos
                                dAnchoCentimetros = oGdPictureImaging.GetWidthInches(ImagenCaraB) * 2.54
                                dAltoCentimetros = oGdPictureImaging.GetHeightInches(ImagenCaraB) * 2.54

                                'Decidir si rotar el segundo documento 
                                If dAnchoCentimetros < dAltoCentimetros Then
                                    ' The back is turned 270 degrees, opposite to the fronts: 0
                                    ' becomes 270, and 90 becomes 0. The patterns *.jpg and
                                    ' *.jpeg are saved as JPEG here.
                                    If Not EsTamannoMasGrandeDocConocido(dAnchoCentimetros, dAltoCentimetros) Then
                                        oGdPictureImaging.Rotate(ImagenCaraB, Drawing.RotateFlipType.Rotate270FlipNone)
                                        Dim anversoReverso As Integer = (DocIdentidad.RotacionCaraB + 270) Mod 360
                                        DocIdentidad.RotacionCaraB = anversoReverso
                                        If strTipoArchivos = "*.jpg" OrElse strTipoArchivos = "*.jpeg" Then
                                            oGdPictureImaging.SaveAsJPEG(ImagenCaraB, arrFi(archivos).FullName, 100)
                                        Else
                                            oGdPictureImaging.SaveAsTIFF(ImagenCaraB, arrFi(archivos).FullName, GdPicture9.TiffCompression.TiffCompressionCCITT4)
                                        End If
                                        Dim auxiliar As Double = dAltoCentimetros
                                        dAltoCentimetros = dAnchoCentimetros
                                        dAnchoCentimetros = auxiliar
                                    End If
                                End If

                                ' Type of the back. A large back reuses the barcode type found on
                                ' an earlier large page, or reads a barcode itself when none was
                                ' found and permission exists; otherwise the back is typed by
                                ' size. A forced type wins over both.
                                If glObtenerTipoDocEspecifico = obmezaTipoDocumento.Desconocido Then

                                    If EsTamannoMasGrandeDocConocido(dAnchoCentimetros, dAltoCentimetros) Then
                                        If TipoDocumentoTamaño = obmezaTipoDocumento.NoEsDocumentodeIdentidad AndAlso New obmezaIdentidad().Configuracion.ComprobarPermisoLecturaCodigosBarras() Then
                                            Dim CodBarras As New Obtener_CodigoBarras()
                                            CodBarras.ImageIDOriginal = ImagenCaraB
                                            CodBarras.ResDocIdentidad = DocIdentidad
                                            TipoDoc = CodBarras.DetectarTipoCodBarras()
                                            TipoDocumentoTamaño = TipoDoc
                                        Else
                                            TipoDoc = TipoDocumentoTamaño
                                        End If
                                    Else
                                        TipoDoc = DetectarTipoPorTamaño(dAnchoCentimetros, dAltoCentimetros)
                                    End If
                                Else
                                    TipoDoc = glObtenerTipoDocEspecifico
                                End If

                                ' Matching front and back types go straight to ProcesarArchivo.
                                ' PermisoConducir is excluded so that a licence pair goes through
                                ' the case below that resets the front to Desconocido for pattern
                                ' detection.
                                If TipoDoc = DocIdentidad.TipoDeDocumento AndAlso TipoDoc <> obmezaTipoDocumento.PermisoConducir Then
                                    resultadoGeneral = ProcesarArchivo(DocIdentidad, ImagenCaraA, ImagenCaraB)
                                Else
                                    Select Case TipoDoc
                                        ' A back that is not an identity document leaves the pair
                                        ' unread, and the record is still added with both files
                                        ' consumed.
                                        Case obmezaTipoDocumento.NoEsDocumentodeIdentidad
                                        Case obmezaTipoDocumento.Pasaporte
                                            resultadoGeneral = ProcesarArchivo(DocIdentidad, ImagenCaraA, ImagenCaraB)
                                            ' A back that looks like a passport is read with the
                                            ' front, then archivos steps back, so that file is
                                            ' read again as the next front.
                                            archivos = archivos - 1  'Solo hay un pasaporte se anula la intruducción del segundo
                                        ' An old DNI back is not read with the front; the step
                                        ' back makes it the next front.
                                        Case obmezaTipoDocumento.DNIAntiguo
                                            'Deberia ser 2 documentos
                                            archivos = archivos - 1  'Solo hay un DNIAntiguo
                                        Case obmezaTipoDocumento.DNI
                                            ' A DNI back fixes an unknown or licence front as a
                                            ' DNI: the back label is the detected value, and the
                                            ' front gets the opposite face of the same document
                                            ' from GetCaraContrariaMismoDoc.
                                            If DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Desconocido Or DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.PermisoConducir Then
                                                DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.DNI
                                                DocIdentidad.TipoDeDocumentoAnverso = GetCaraContrariaMismoDoc(TipoDoc)
                                                DocIdentidad.TipoDeDocumentoReverso = TipoDoc
                                                resultadoGeneral = ProcesarArchivo(DocIdentidad, ImagenCaraA, ImagenCaraB)
                                            Else
                                                resultadoGeneral = ProcesarArchivo(DocIdentidad, ImagenCaraA, ImagenCaraB)
                                            End If
                                        Case obmezaTipoDocumento.PermisoConducir
                                            ' A licence back has three outcomes. An unknown front
                                            ' becomes a DNI with the back labelled opposite to the
                                            ' front. A licence front is reset to Desconocido so
                                            ' ProcesarArchivo detects the pair by pattern. Any
                                            ' other front is first re-detected by pattern on its
                                            ' own (back handle 0), and the back label is set
                                            ' opposite to the front.
                                            If DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Desconocido Then
                                                DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.DNI
                                                DocIdentidad.TipoDeDocumentoReverso = GetCaraContrariaMismoDoc(DocIdentidad.TipoDeDocumentoAnverso)
                                            ElseIf DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.PermisoConducir Then
                                                DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Desconocido
                                            Else
                                                Dim inte As Integer = 0
                                                resultadoGeneral = DetectarTipoPatron(DocIdentidad, ImagenCaraA, inte)
                                                DocIdentidad.TipoDeDocumentoReverso = GetCaraContrariaMismoDoc(DocIdentidad.TipoDeDocumentoAnverso)
                                            End If
                                            resultadoGeneral = ProcesarArchivo(DocIdentidad, ImagenCaraA, ImagenCaraB)
                                        Case Else
                                            ' Any other back type: a licence front is reset to
                                            ' Desconocido so pattern detection decides, and the
                                            ' pair is read as it is.
                                            If DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.PermisoConducir Then
                                                DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Desconocido
                                            End If
                                            resultadoGeneral = ProcesarArchivo(DocIdentidad, ImagenCaraA, ImagenCaraB)
                                    End Select
                                End If
                            End If
                        End If
                        ' NumOrden is one more than the index of the last file used: a pair at
                        ' indexes 0 and 1 gets 2, and a single image at index 0 gets 1.
                        DocIdentidad.NumOrden = archivos + 1
                        gDocumentosProcesados.Add(DocIdentidad)
                        If Not sBackWorker Is Nothing AndAlso sBackWorker.WorkerReportsProgress = True Then
                            porcentaje = CInt((archivos / arrFi.Length) * 100)
                            sBackWorker.ReportProgress(porcentaje + ChapuNotificarScanSnapDigitalizarProgress)
                        End If
                        archivos = archivos + 1
                        RaiseEvent ElementoProcesado(DocIdentidad)
                    End If

                    ' Both shared handles are released at the end of every iteration. The back
                    ' handle is 0 on the paths that never opened one.
                    oGdPictureImaging.ReleaseGdPictureImage(ImagenCaraA)
                    oGdPictureImaging.ReleaseGdPictureImage(ImagenCaraB)
                End While


            End If
        Catch ex As Exception
            ' Any exception ends the loop. The error replaces the run result, and
            ' ProcesoCompletado is still raised below.
            resultadoGeneral.Codigo = EResultado.General
            resultadoGeneral.Texto = ex.Message
        End Try

        RaiseEvent ProcesoCompletado(resultadoGeneral)
        Return resultadoGeneral
    End Function

    ''' <summary>
    ''' Reads an old DNI once ProcesarArchivo's Extranjero branch has re-labelled the record as
    ''' DNIAntiguo. Both face labels are fixed to the DNIAntiguo pair, ObtenerDniAntiguo fills the
    ''' fields and ClassDNITomaDecisiones settles them; only the decision step's Resultado is
    ''' returned. Unlike the DNIAntiguo case in ProcesarArchivo, it does not set the Spanish issuer
    ''' fields.
    ''' </summary>
    Private Function TratarDNIAntiguo(ByRef ResDocIdentidad As obmezaDocumentoIdentidad,
                                  ImageIDCaraA As Integer,
                                  ImageIDCaraB As Integer) As Resultado
        Dim resultado As New Resultado
        resultado.Codigo = EResultado.Correcto
        ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.DNIAntiguoCaraA
        ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.DNIAntiguoCaraB
        ObtenerDniAntiguo(ResDocIdentidad, ImageIDCaraA, ImageIDCaraB)
        ResDocIdentidad.ProvinciaNacimientoEsUnPais = False
        Dim objTomaDesiciones As New ClassDNITomaDecisiones(ResDocIdentidad)
        resultado = objTomaDesiciones.TomaDecisiones
        ' The photo comes from the image holding the front face. After a swap (CarasAlternadas)
        ' that is B, used only when two faces exist; otherwise A, unless A was labelled as the
        ' back.
        If glObtenerFoto Then
            If ResDocIdentidad.CarasAlternadas Then                             'Ha sido leido rotando la imagen original
                If Not ProcesarUnaSolaCara Then
                    ObtenerFotoDNI(ResDocIdentidad, ImageIDCaraB)
                End If
            Else
                If ResDocIdentidad.TipoDeDocumentoAnverso <> obmezaTipoCarasDocumento.DNIAntiguoCaraB Then
                    ObtenerFotoDNI(ResDocIdentidad, ImageIDCaraA)
                End If
            End If
        End If

        ' The signature is taken from the other image: A after a swap in two-face mode, otherwise
        ' B, even when B is 0 in single-face mode.
        If glObtenerFirma Then
            If ResDocIdentidad.CarasAlternadas Then                             'Ha sido leido rotando la imagen original
                If Not ProcesarUnaSolaCara Then
                    ObtenerFirmaDNI(ResDocIdentidad, ImageIDCaraA)
                End If
            Else
                ObtenerFirmaDNI(ResDocIdentidad, ImageIDCaraB)
            End If
        End If

        Return resultado

    End Function

    ''' <summary>
    ''' Reads a driving-licence record of either licence type. When the stored face labels show the
    ''' faces in reverse order (and OCR is not being redone), the labels are normalised to
    ''' PermisoConducirA/permisoConducirB, the paths are exchanged, CarasAlternadas is set, and the
    ''' reader receives B as front and A as back; photo and signature then come from B. OcrB is
    ''' cleared on both paths before returning.
    ''' </summary>
    Private Function TratarPermisoConducir(ByRef ResDocIdentidad As obmezaDocumentoIdentidad,
                                           ImageIDCaraA As Integer,
                                           ImageIDCaraB As Integer) As Resultado
        Dim resultado As New Resultado
        resultado.Codigo = EResultado.Correcto
        If glRehaciendoOCR = False AndAlso CarasAlternadas(ResDocIdentidad.TipoDeDocumentoAnverso, ResDocIdentidad.TipoDeDocumentoReverso) Then
            ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.PermisoConducirA
            ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.permisoConducirB
            Dim rutaAuxiliar As String = ResDocIdentidad.RutaImagenAnverso
            ResDocIdentidad.RutaImagenAnverso = ResDocIdentidad.RutaImagenReverso
            ResDocIdentidad.RutaImagenReverso = rutaAuxiliar
            ResDocIdentidad.CarasAlternadas = True
            resultado = ObtenerPConducir(ResDocIdentidad, ImageIDCaraB, ImageIDCaraA)
            If glObtenerFoto Then
                ObtenerFotoDNI(ResDocIdentidad, ImageIDCaraB)
            End If

            If glObtenerFirma Then
                ObtenerFirmaDNI(ResDocIdentidad, ImageIDCaraB)
            End If
        Else
            resultado = ObtenerPConducir(ResDocIdentidad, ImageIDCaraA, ImageIDCaraB)
            ' Without a swap, photo and signature are cropped from A unless A was labelled as the
            ' licence's back face.
            If ResDocIdentidad.TipoDeDocumentoAnverso <> obmezaTipoCarasDocumento.permisoConducirB Then
                If glObtenerFoto Then
                    ObtenerFotoDNI(ResDocIdentidad, ImageIDCaraA)
                End If

                If glObtenerFirma Then
                    ObtenerFirmaDNI(ResDocIdentidad, ImageIDCaraA)
                End If
            End If
        End If
        ResDocIdentidad.OcrB = Nothing


        Return resultado

    End Function

    ''' <summary>
    ''' Finishes one record from a front handle and an optional back handle (0 when absent). It
    ''' settles the type (forced, re-detected in ICAO-only mode, by pattern, or by an OCR test for
    ''' Spanish back faces) and labels which image holds which face. It then runs the reader and
    ''' decision class for that type and finally fills Nacionalidad and rebuilds the MRZ. Branches
    ''' that detect swapped faces also exchange the stored paths and pass the handles as B, A.
    ''' Exceptions come back as EResultado.General.
    ''' </summary>
    Public Function ProcesarArchivo(ByRef ResDocIdentidad As obmezaDocumentoIdentidad, ImageIDCaraA As Integer, Optional ImageIDCaraB As Integer = 0) As Resultado
        Dim resultado As New Resultado
        resultado.Codigo = EResultado.Correcto

        Try
            ' ICAO-only mode re-detects the type unless one of the listed types is forced, so a
            ' forced value outside this list is ignored here.
            If glLeerSoloICAO AndAlso glObtenerTipoDocEspecifico <> obmezaTipoDocumento.CodigoBarras1D AndAlso
                glObtenerTipoDocEspecifico <> obmezaTipoDocumento.CodigoBarrasDataMatrix AndAlso
                glObtenerTipoDocEspecifico <> obmezaTipoDocumento.CodigoBarrasPDF417 AndAlso
                glObtenerTipoDocEspecifico <> obmezaTipoDocumento.CodigoBarrasQR AndAlso
                glObtenerTipoDocEspecifico <> obmezaTipoDocumento.Cheque AndAlso
                glObtenerTipoDocEspecifico <> obmezaTipoDocumento.Pasaporte AndAlso
                glObtenerTipoDocEspecifico <> obmezaTipoDocumento.PermisoConducir AndAlso
                glObtenerTipoDocEspecifico <> obmezaTipoDocumento.DNIAntiguo AndAlso
                glObtenerTipoDocEspecifico <> obmezaTipoDocumento.Extranjero Then
                ' Reads the shared size fields left by the caller. In ProcesarCarpeta's two-face
                ' path these hold the back's size by the time this runs.
                If EsTamannoMasGrandeDocConocido(dAnchoCentimetros, dAltoCentimetros) AndAlso
                 New obmezaIdentidad().Configuracion.ComprobarPermisoLecturaCodigosBarras() Then
                    Dim objCodBarras As New Obtener_CodigoBarras()
                    objCodBarras.ImageIDOriginal = ImageIDCaraA
                    objCodBarras.ResDocIdentidad = ResDocIdentidad
                    ' The returned type is discarded; only changes the barcode reader makes
                    ' through ResDocIdentidad can affect the record.
                    objCodBarras.DetectarTipoCodBarras()
                Else
                    ResDocIdentidad.TipoDeDocumento = DetectarTipoPorTamaño(dAnchoCentimetros, dAltoCentimetros)
                End If
            ElseIf glObtenerTipoDocEspecifico <> obmezaTipoDocumento.Desconocido Then
                ResDocIdentidad.TipoDeDocumento = glObtenerTipoDocEspecifico
            End If

            If ResDocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Desconocido OrElse
                ResDocIdentidad.TipoDeDocumento = obmezaTipoDocumento.DocumentoIdentidad Then

                ' Pattern detection runs for unknown and generic identity types. Any code above
                ' Correcto counts as failure and clears the type and both face labels, so the OCR
                ' face test below takes over.
                resultado = DetectarTipoPatron(ResDocIdentidad, ImageIDCaraA, ImageIDCaraB)
                If resultado.Codigo > EResultado.Correcto Then
                    ResDocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Desconocido
                    ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.Desconocido
                    ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.Desconocido
                End If
            End If


            If ResDocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Desconocido _
                OrElse (ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.PermisoResidenciaLituaniaCaraB AndAlso ProcesarUnaSolaCara) Then 'Puede ser cara B de una espannola

                Dim objDetectarCaraB As New DetectarSiAnversoReversoCara
                Dim esA As Boolean = True
                Dim resulta2 As Boolean = False
                ' esA starts True. With two images the back is tested first, and if it looks like
                ' a front, the front is tested and resulta2 marks that order. Back tested as back
                ' gives esA False and resulta2 False, so the front is labelled CaraA and the back
                ' CaraB. Back as front and front as back gives esA False and resulta2 True, so the
                ' labels are swapped. Two fronts leave esA True and nothing is relabelled.
                If ProcesarUnaSolaCara Then
                    objDetectarCaraB.OCrDetectar_EsCaraB(ImageIDCaraA, esA)
                Else
                    If ImageIDCaraB > 0 Then
                        objDetectarCaraB.OCrDetectar_EsCaraB(ImageIDCaraB, esA)
                        If esA Then
                            objDetectarCaraB.OCrDetectar_EsCaraB(ImageIDCaraA, esA)
                            resulta2 = True
                        End If
                    Else
                        objDetectarCaraB.OCrDetectar_EsCaraB(ImageIDCaraA, esA)
                    End If
                End If
                If esA = False Then
                    ' A Spanish back fixes the type from TipoDocEspannol. In single-face mode only
                    ' the front label is set, as the back face; with two faces the pair is
                    ' labelled in the order resulta2 gives.
                    If objDetectarCaraB.Espannol Then
                        Select Case objDetectarCaraB.TipoDocEspannol
                            Case obmezaTipoDocumento.NIE
                                If ProcesarUnaSolaCara Then
                                    ResDocIdentidad.TipoDeDocumento = obmezaTipoDocumento.NIE
                                    ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.NIECaraB
                                Else
                                    If resulta2 = False Then
                                        ResDocIdentidad.TipoDeDocumento = obmezaTipoDocumento.NIE
                                        ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.NIECaraA
                                        ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.NIECaraB
                                    Else
                                        ResDocIdentidad.TipoDeDocumento = obmezaTipoDocumento.NIE
                                        ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.NIECaraB
                                        ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.NIECaraA
                                    End If
                                End If
                            Case obmezaTipoDocumento.PermisoResidencia
                                If ProcesarUnaSolaCara Then
                                    ResDocIdentidad.TipoDeDocumento = obmezaTipoDocumento.PermisoResidencia
                                    ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.PermisoResidenciaCaraB
                                Else
                                    If resulta2 = False Then
                                        ResDocIdentidad.TipoDeDocumento = obmezaTipoDocumento.PermisoResidencia
                                        ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.PermisoResidenciaCaraA
                                        ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.PermisoResidenciaCaraB
                                    Else
                                        ResDocIdentidad.TipoDeDocumento = obmezaTipoDocumento.PermisoResidencia
                                        ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.PermisoResidenciaCaraB
                                        ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.PermisoResidenciaCaraA
                                    End If
                                End If
                            Case obmezaTipoDocumento.eDNI
                                If ProcesarUnaSolaCara Then
                                    ResDocIdentidad.TipoDeDocumento = obmezaTipoDocumento.eDNI
                                    ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.DNICaraB
                                Else
                                    If resulta2 = False Then
                                        ResDocIdentidad.TipoDeDocumento = obmezaTipoDocumento.eDNI
                                        ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.DNICaraA
                                        ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.DNICaraB
                                    Else
                                        ResDocIdentidad.TipoDeDocumento = obmezaTipoDocumento.eDNI
                                        ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.DNICaraB
                                        ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.DNICaraA
                                    End If
                                End If
                            ' Any other Spanish type reported by the OCR test is taken as eDNI30.
                            Case Else
                                If ProcesarUnaSolaCara Then
                                    ResDocIdentidad.TipoDeDocumento = obmezaTipoDocumento.eDNI30
                                    ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.eDNI30CaraB
                                Else
                                    If resulta2 = False Then
                                        ResDocIdentidad.TipoDeDocumento = obmezaTipoDocumento.eDNI30
                                        ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.eDNI30CaraA
                                        ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.eDNI30CaraB
                                    Else
                                        ResDocIdentidad.TipoDeDocumento = obmezaTipoDocumento.eDNI30
                                        ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.eDNI30CaraB
                                        ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.eDNI30CaraA
                                    End If
                                End If
                        End Select
                    End If

                    ' A back face that is not Spanish, while the type is still unknown, makes the
                    ' record a generic Extranjero, labelled in the same resulta2 order. In the
                    ' Lithuanian case the type is already set, so this does not apply.
                    If ResDocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Desconocido Then
                        If resulta2 = False Then
                            ResDocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Extranjero
                            ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.ExtranjeroA
                            ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.ExtranjeroB
                        Else
                            ResDocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Extranjero
                            ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.ExtranjeroB
                            ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.ExtranjeroA
                        End If
                    End If

                End If
            End If

            ' Returns before glProcesarMRZ is replaced, so the MRZ object from the previous call
            ' stays in place.
            If glProcesarSoloDetectarTipoDoc Then Return resultado

            glProcesarMRZ = New ProcesarMRZ()

            If ResDocIdentidad.RutaImagenAnverso <> "" Then
                ' Mobile captures are recognised only by vi_front or vi_back in the front path, in
                ' any letter case.
                If ResDocIdentidad.RutaImagenAnverso.ToLower.Contains("vi_front") OrElse ResDocIdentidad.RutaImagenAnverso.ToLower.Contains("vi_back") Then
                    glProcesarArchivosdeMovil = True
                End If
            End If
            Select Case ResDocIdentidad.TipoDeDocumento
                Case obmezaTipoDocumento.Pasaporte
                    Dim volteada As Boolean = False
                    ' A passport is read from one page: the back path is cleared and no back
                    ' handle is passed.
                    ResDocIdentidad.RutaImagenReverso = ""
                    ' The last argument numbers the OCR attempt: 1 here, 2 and 3 in the retries
                    ' below. The fourth is passed True on every call after the first.
                    resultado = ObtenerPasaporte(ResDocIdentidad, ImageIDCaraA, 0, , 1)

                    ' A flipped first read turns the handle 180 degrees and reads again. If that
                    ' read is flipped too, the turn is undone and volteada skips the extra passes.
                    ' Otherwise the in-place turn is undone and RotarCara180Grados is called on
                    ' the same handle through a RotarDocumentoidentidad for the front face.
                    If resultado.Codigo = EResultado.ImagenVolteada Then
                        oGdPictureImaging.Rotate(ImageIDCaraA, Drawing.RotateFlipType.Rotate180FlipNone)  'Voltear la imagen
                        resultado = ObtenerPasaporte(ResDocIdentidad, ImageIDCaraA, 0, True, 1)
                        If resultado.Codigo = EResultado.ImagenVolteada Then
                            oGdPictureImaging.Rotate(ImageIDCaraA, Drawing.RotateFlipType.Rotate180FlipNone)  'Voltear la imagen
                            volteada = True
                        Else
                            oGdPictureImaging.Rotate(ImageIDCaraA, Drawing.RotateFlipType.Rotate180FlipNone)  'Voltear la imagen
                            Dim rotar As New RotarDocumentoidentidad(ResDocIdentidad, True)
                            resultado = rotar.RotarCara180Grados(ImageIDCaraA)
                        End If
                    End If

                    Dim TomaDescisionesPasaportes As New Class_Pasaportes_TomaDecisiones(ResDocIdentidad)
                    resultado = TomaDescisionesPasaportes.TomaDecisiones
                    ' The document-number confidence is overridden after the decision pass, just
                    ' before the thresholds below are tested.
                    If Not glObtenerNumeroSoporteconConfianza Then ResDocIdentidad.NumeroDocumentoConfianza = 100

                    If volteada = False Then
                        ' Any weak field triggers a second OCR pass into a fresh record. Most
                        ' fields count as weak at 50 or less; the country codes and, for Spanish
                        ' passports, the support number count as weak only below 50. So
                        ' NumeroDocumentoConfianza 50 retries and 51 does not, while
                        ' CodigoPaisConfianza 50 does not retry and 49 does.
                        If ResDocIdentidad.NumeroDocumentoConfianza <= 50 OrElse
                            ResDocIdentidad.NombrePropioConfianza <= 50 OrElse
                            ResDocIdentidad.NombreApellidoPrimeroConfianza <= 50 OrElse
                            (ResDocIdentidad.CodigoPaisEmisor = "ESP" AndAlso ResDocIdentidad.NumeroSoporteConfianza < 50) OrElse
                            (ResDocIdentidad.FechaCaducidadConfianza <= 50 OrElse
                            ResDocIdentidad.FechaNacimientoConfianza <= 50 OrElse
                            ResDocIdentidad.CodigoPaisConfianza < 50 OrElse
                            ResDocIdentidad.CodigoPaisEmisorConfianza < 50) Then
                            Dim ResDocIdentidad2 As New obmezaDocumentoIdentidad
                            resultado = ObtenerPasaporte(ResDocIdentidad2, ImageIDCaraA, 0, True, 2)
                            Dim TomaDescisionesPasaportes2 As New Class_Pasaportes_TomaDecisiones(ResDocIdentidad2)

                            resultado = TomaDescisionesPasaportes2.TomaDecisiones

                            ' DecidirMejoresCamposPasaporte, called on the first decision object,
                            ' merges the new read into a record that replaces ResDocIdentidad.
                            ' Since the parameter is ByRef, the caller's variable now points at
                            ' the merged record, and a still-weak result gets the same treatment
                            ' once more with attempt 3.
                            Dim ResDocIdentidad3 As obmezaDocumentoIdentidad = TomaDescisionesPasaportes.DecidirMejoresCamposPasaporte(ResDocIdentidad2)
                            ResDocIdentidad = ResDocIdentidad3
                            If ResDocIdentidad.NumeroDocumentoConfianza <= 50 OrElse
                                ResDocIdentidad.NombrePropioConfianza <= 50 OrElse
                                ResDocIdentidad.NombreApellidoPrimeroConfianza <= 50 OrElse
                                (ResDocIdentidad.CodigoPaisEmisor = "ESP" AndAlso ResDocIdentidad.NumeroSoporteConfianza < 50) OrElse
                                (ResDocIdentidad.FechaCaducidadConfianza <= 50 OrElse
                                ResDocIdentidad.FechaNacimientoConfianza <= 50 OrElse
                                ResDocIdentidad.CodigoPaisConfianza < 50 OrElse
                                ResDocIdentidad.CodigoPaisEmisorConfianza < 50) Then
                                ResDocIdentidad2 = New obmezaDocumentoIdentidad
                                resultado = ObtenerPasaporte(ResDocIdentidad2, ImageIDCaraA, 0, True, 3)
                                Dim TomaDescisionesPasaportes3 As New Class_Pasaportes_TomaDecisiones(ResDocIdentidad2)
                                resultado = TomaDescisionesPasaportes3.TomaDecisiones
                                ResDocIdentidad3 = TomaDescisionesPasaportes.DecidirMejoresCamposPasaporte(ResDocIdentidad2)
                                ResDocIdentidad = ResDocIdentidad3
                            End If
                        End If


                    End If

                    ' The front label is set only now, from the issuing country the reads
                    ' produced: ESP gives PasaporteEspanol, and anything else, including an empty
                    ' code, gives PasaporteExtranjero.
                    If ResDocIdentidad.CodigoPaisEmisor = "ESP" Then
                        ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.PasaporteEspanol
                    Else
                        ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.PasaporteExtranjero
                    End If
                    If glObtenerFoto Then
                        ObtenerFotoDNI(ResDocIdentidad, ImageIDCaraA)
                    End If
                    If glObtenerFirma Then
                        ObtenerFirmaDNI(ResDocIdentidad, ImageIDCaraA)
                    End If

                Case obmezaTipoDocumento.DNIAntiguo

                    ' With a forced type in single-face mode (and no OCR redo) only the front
                    ' label is set, as front or back according to glProcesarUnaSolaCaraAnverso.
                    ' Every other call labels both faces in the standard order.
                    If (glObtenerTipoDocEspecifico <> obmezaTipoDocumento.Desconocido) AndAlso (ProcesarUnaSolaCara) AndAlso (glRehaciendoOCR = False) Then
                        If glProcesarUnaSolaCaraAnverso Then
                            ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.DNIAntiguoCaraA
                        Else
                            ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.DNIAntiguoCaraB
                        End If
                    Else
                        ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.DNIAntiguoCaraA
                        ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.DNIAntiguoCaraB
                    End If

                    ' The reader's Resultado is replaced by the decision step's, and the photo and
                    ' signature choice that follows is the same as in TratarDNIAntiguo.
                    resultado = ObtenerDniAntiguo(ResDocIdentidad, ImageIDCaraA, ImageIDCaraB)
                    ResDocIdentidad.ProvinciaNacimientoEsUnPais = False
                    Dim TomaDescisiones As New ClassDNITomaDecisiones(ResDocIdentidad)
                    resultado = TomaDescisiones.TomaDecisiones
                    If glObtenerFoto Then
                        If ResDocIdentidad.CarasAlternadas Then                             'Ha sido leido rotando la imagen original
                            If Not ProcesarUnaSolaCara Then
                                ObtenerFotoDNI(ResDocIdentidad, ImageIDCaraB)
                            End If
                        Else
                            If ResDocIdentidad.TipoDeDocumentoAnverso <> obmezaTipoCarasDocumento.DNIAntiguoCaraB Then
                                ObtenerFotoDNI(ResDocIdentidad, ImageIDCaraA)
                            End If
                        End If
                    End If
                    If glObtenerFirma Then
                        If ResDocIdentidad.CarasAlternadas Then                             'Ha sido leido rotando la imagen original
                            If Not ProcesarUnaSolaCara Then
                                ObtenerFirmaDNI(ResDocIdentidad, ImageIDCaraA)
                            End If
                        Else
                            ObtenerFirmaDNI(ResDocIdentidad, ImageIDCaraB)
                        End If
                    End If
                    ResDocIdentidad.CodigoPaisEmisor = "ESP"
                    ResDocIdentidad.NacionEmisora = "ESPAÑA"
                    ResDocIdentidad.CodigoPaisEmisorConfianza = 100

                Case obmezaTipoDocumento.NoEsDocumentodeIdentidad
                    ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.NoEsDocumentodeIdentidad
                    ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.NoEsDocumentodeIdentidad
                ' A DNI face swap is not handled here. The read and ClassDNITomaDecisiones run on
                ' A and B as given, and CarasAlternadas, as the reader leaves it, only chooses the
                ' images for photo and signature.
                Case obmezaTipoDocumento.DNI
                    If (glObtenerTipoDocEspecifico <> obmezaTipoDocumento.Desconocido) AndAlso (ProcesarUnaSolaCara) AndAlso (glRehaciendoOCR = False) Then
                        If glProcesarUnaSolaCaraAnverso Then
                            ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.DNICaraA
                        Else
                            ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.DNICaraB
                        End If
                    End If

                    resultado = ObtenerDniPlastificado(ResDocIdentidad, ImageIDCaraA, ImageIDCaraB)

                    Dim TomaDescisiones As New ClassDNITomaDecisiones(ResDocIdentidad)
                    resultado = TomaDescisiones.TomaDecisiones
                    If glObtenerFoto Then
                        If ResDocIdentidad.CarasAlternadas Then                             'Ha sido leido rotando la imagen original
                            If Not ProcesarUnaSolaCara Then
                                ObtenerFotoDNI(ResDocIdentidad, ImageIDCaraB)
                            End If
                        Else
                            If ResDocIdentidad.TipoDeDocumentoAnverso <> obmezaTipoCarasDocumento.DNICaraB Then
                                ObtenerFotoDNI(ResDocIdentidad, ImageIDCaraA)
                            End If
                        End If
                    End If
                    ' Unlike the old DNI, the signature comes from the same image as the photo: B
                    ' after a swap in two-face mode, otherwise A unless A is the DNICaraB face.
                    If glObtenerFirma Then
                        If ResDocIdentidad.CarasAlternadas Then                             'Ha sido leido rotando la imagen original
                            If Not ProcesarUnaSolaCara Then
                                ObtenerFirmaDNI(ResDocIdentidad, ImageIDCaraB)
                            End If
                        Else
                            If ResDocIdentidad.TipoDeDocumentoAnverso <> obmezaTipoCarasDocumento.DNICaraB Then
                                ObtenerFirmaDNI(ResDocIdentidad, ImageIDCaraA)
                            End If
                        End If
                    End If

                    ResDocIdentidad.LetrasTipoDocumentoMRZ = "ID"
                    ResDocIdentidad.CodigoPaisEmisor = "ESP"
                    ResDocIdentidad.NacionEmisora = "ESPAÑA"
                    ResDocIdentidad.CodigoPaisEmisorConfianza = 100
                ' Same face labelling and image choice as DNI, but no decision class runs, so the
                ' reader's own Resultado is returned.
                Case obmezaTipoDocumento.NIEAntiguo

                    If (glObtenerTipoDocEspecifico <> obmezaTipoDocumento.Desconocido) AndAlso (ProcesarUnaSolaCara) AndAlso (glRehaciendoOCR = False) Then
                        If glProcesarUnaSolaCaraAnverso Then
                            ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.NIEAntiguoCaraA
                        Else
                            ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.NIEAntiguoCaraB
                        End If
                    End If

                    resultado = ObtenereNIEPlastificado(ResDocIdentidad, ImageIDCaraA, ImageIDCaraB)

                    If glObtenerFoto Then
                        If ResDocIdentidad.CarasAlternadas Then                             'Ha sido leido rotando la imagen original
                            If Not ProcesarUnaSolaCara Then
                                ObtenerFotoDNI(ResDocIdentidad, ImageIDCaraB)
                            End If
                        Else
                            If ResDocIdentidad.TipoDeDocumentoAnverso <> obmezaTipoCarasDocumento.NIEAntiguoCaraB Then
                                ObtenerFotoDNI(ResDocIdentidad, ImageIDCaraA)
                            End If
                        End If
                    End If
                    If glObtenerFirma Then
                        If ResDocIdentidad.CarasAlternadas Then                             'Ha sido leido rotando la imagen original
                            If Not ProcesarUnaSolaCara Then
                                ObtenerFirmaDNI(ResDocIdentidad, ImageIDCaraB)
                            End If
                        Else
                            If ResDocIdentidad.TipoDeDocumentoAnverso <> obmezaTipoCarasDocumento.NIEAntiguoCaraB Then
                                ObtenerFirmaDNI(ResDocIdentidad, ImageIDCaraA)
                            End If
                        End If
                    End If

                    ResDocIdentidad.LetrasTipoDocumentoMRZ = "IX"
                    ResDocIdentidad.CodigoPaisEmisor = "ESP"
                    ResDocIdentidad.NacionEmisora = "ESPAÑA"
                    ResDocIdentidad.CodigoPaisEmisorConfianza = 100
                Case obmezaTipoDocumento.eDNI
                    If (glObtenerTipoDocEspecifico <> obmezaTipoDocumento.Desconocido) AndAlso (ProcesarUnaSolaCara) AndAlso (glRehaciendoOCR = False) Then
                        If glProcesarUnaSolaCaraAnverso Then
                            ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.eDNICaraA
                        Else
                            ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.eDNICaraB
                        End If
                    End If
                    ' Swapped faces are relabelled with eDNICaraA as front and DNICaraB as back.
                    ' The stored paths are exchanged so RutaImagenAnverso names the front, and the
                    ' reader gets the handles as B, A; photo and signature then come from B.
                    If glRehaciendoOCR = False AndAlso CarasAlternadas(ResDocIdentidad.TipoDeDocumentoAnverso, ResDocIdentidad.TipoDeDocumentoReverso) Then
                        ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.eDNICaraA
                        ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.DNICaraB
                        Dim rutaAuxiliar As String = ResDocIdentidad.RutaImagenAnverso
                        ResDocIdentidad.RutaImagenAnverso = ResDocIdentidad.RutaImagenReverso
                        ResDocIdentidad.RutaImagenReverso = rutaAuxiliar
                        ResDocIdentidad.CarasAlternadas = True
                        resultado = ObtenereDniTarjerta(ResDocIdentidad, ImageIDCaraB, ImageIDCaraA)
                        If glObtenerFoto Then
                            ObtenerFotoDNI(ResDocIdentidad, ImageIDCaraB)
                        End If

                        If glObtenerFirma Then
                            ObtenerFirmaDNI(ResDocIdentidad, ImageIDCaraB)
                        End If
                    Else
                        resultado = ObtenereDniTarjerta(ResDocIdentidad, ImageIDCaraA, ImageIDCaraB)
                        ' A flipped read returns at once, before the Spanish issuer fields,
                        ' nationality and MRZ rebuild. The front ends turn the image 180 degrees
                        ' and retry only in single-face mode.
                        If resultado.Codigo = EResultado.ImagenVolteada Then Return resultado
                        If ResDocIdentidad.TipoDeDocumentoAnverso <> obmezaTipoCarasDocumento.eDNICaraB Then
                            If glObtenerFoto Then
                                ObtenerFotoDNI(ResDocIdentidad, ImageIDCaraA)
                            End If
                            If glObtenerFirma Then
                                ObtenerFirmaDNI(ResDocIdentidad, ImageIDCaraA)
                            End If
                        End If
                    End If
                    ResDocIdentidad.LetrasTipoDocumentoMRZ = "ID"
                    ResDocIdentidad.CodigoPaisEmisor = "ESP"
                    ResDocIdentidad.NacionEmisora = "ESPAÑA"
                    ResDocIdentidad.CodigoPaisEmisorConfianza = 100

                ' Handled exactly like eDNI, with the eDNI30 face labels and reader.
                Case obmezaTipoDocumento.eDNI30
                    If (glObtenerTipoDocEspecifico <> obmezaTipoDocumento.Desconocido) AndAlso (ProcesarUnaSolaCara) AndAlso (glRehaciendoOCR = False) Then
                        If glProcesarUnaSolaCaraAnverso Then
                            ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.eDNI30CaraA
                        Else
                            ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.eDNI30CaraB
                        End If
                    End If
                    If glRehaciendoOCR = False AndAlso CarasAlternadas(ResDocIdentidad.TipoDeDocumentoAnverso, ResDocIdentidad.TipoDeDocumentoReverso) Then
                        ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.eDNI30CaraA
                        ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.eDNI30CaraB
                        Dim rutaAuxiliar As String = ResDocIdentidad.RutaImagenAnverso
                        ResDocIdentidad.RutaImagenAnverso = ResDocIdentidad.RutaImagenReverso
                        ResDocIdentidad.RutaImagenReverso = rutaAuxiliar
                        ResDocIdentidad.CarasAlternadas = True
                        resultado = ObtenereDniTarjeta30(ResDocIdentidad, ImageIDCaraB, ImageIDCaraA)
                        If glObtenerFoto Then
                            ObtenerFotoDNI(ResDocIdentidad, ImageIDCaraB)
                        End If

                        If glObtenerFirma Then
                            ObtenerFirmaDNI(ResDocIdentidad, ImageIDCaraB)
                        End If
                    Else
                        resultado = ObtenereDniTarjeta30(ResDocIdentidad, ImageIDCaraA, ImageIDCaraB)
                        If resultado.Codigo = EResultado.ImagenVolteada Then Return resultado
                        If ResDocIdentidad.TipoDeDocumentoAnverso <> obmezaTipoCarasDocumento.eDNI30CaraB Then
                            If glObtenerFoto Then
                                ObtenerFotoDNI(ResDocIdentidad, ImageIDCaraA)
                            End If
                            If glObtenerFirma Then
                                ObtenerFirmaDNI(ResDocIdentidad, ImageIDCaraA)
                            End If
                        End If
                    End If
                    ResDocIdentidad.LetrasTipoDocumentoMRZ = "ID"
                    ResDocIdentidad.CodigoPaisEmisor = "ESP"
                    ResDocIdentidad.NacionEmisora = "ESPAÑA"
                    ResDocIdentidad.CodigoPaisEmisorConfianza = 100

                ' Like eDNI30, except that ClassDNITomaDecisiones also runs after a normal read. A
                ' swapped read gets no decision step.
                Case obmezaTipoDocumento.eDNI40
                    If (glObtenerTipoDocEspecifico <> obmezaTipoDocumento.Desconocido) AndAlso (ProcesarUnaSolaCara) AndAlso (glRehaciendoOCR = False) Then
                        If glProcesarUnaSolaCaraAnverso Then
                            ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.eDNI40CaraA
                        Else
                            ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.eDNI40CaraB
                        End If
                    End If
                    If glRehaciendoOCR = False AndAlso CarasAlternadas(ResDocIdentidad.TipoDeDocumentoAnverso, ResDocIdentidad.TipoDeDocumentoReverso) Then
                        ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.eDNI40CaraA
                        ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.eDNI40CaraB
                        Dim rutaAuxiliar As String = ResDocIdentidad.RutaImagenAnverso
                        ResDocIdentidad.RutaImagenAnverso = ResDocIdentidad.RutaImagenReverso
                        ResDocIdentidad.RutaImagenReverso = rutaAuxiliar
                        ResDocIdentidad.CarasAlternadas = True
                        resultado = ObtenereDniTarjeta40(ResDocIdentidad, ImageIDCaraB, ImageIDCaraA)
                        If glObtenerFoto Then
                            ObtenerFotoDNI(ResDocIdentidad, ImageIDCaraB)
                        End If

                        If glObtenerFirma Then
                            ObtenerFirmaDNI(ResDocIdentidad, ImageIDCaraB)
                        End If
                    Else
                        resultado = ObtenereDniTarjeta40(ResDocIdentidad, ImageIDCaraA, ImageIDCaraB)
                        If resultado.Codigo = EResultado.ImagenVolteada Then Return resultado
                        Dim TomaDescisiones As New ClassDNITomaDecisiones(ResDocIdentidad)
                        resultado = TomaDescisiones.TomaDecisiones
                        If ResDocIdentidad.TipoDeDocumentoAnverso <> obmezaTipoCarasDocumento.eDNI40CaraB Then
                            If glObtenerFoto Then
                                ObtenerFotoDNI(ResDocIdentidad, ImageIDCaraA)
                            End If
                            If glObtenerFirma Then
                                ObtenerFirmaDNI(ResDocIdentidad, ImageIDCaraA)
                            End If
                        End If
                    End If
                    ResDocIdentidad.LetrasTipoDocumentoMRZ = "ID"
                    ResDocIdentidad.CodigoPaisEmisor = "ESP"
                    ResDocIdentidad.NacionEmisora = "ESPAÑA"
                    ResDocIdentidad.CodigoPaisEmisorConfianza = 100
                ' Face swaps are handled as for eDNI, but a flipped read does not return early,
                ' and photo and signature are chosen afterwards by CarasAlternadas for both paths.
                Case obmezaTipoDocumento.ePermisoResidencia
                    If (glObtenerTipoDocEspecifico <> obmezaTipoDocumento.Desconocido) AndAlso (ProcesarUnaSolaCara) AndAlso (glRehaciendoOCR = False) Then
                        If glProcesarUnaSolaCaraAnverso Then
                            ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.ePermisoRedidenciaCaraA
                        Else
                            ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.ePermisoRedidenciaCaraB
                        End If
                    End If
                    If glRehaciendoOCR = False AndAlso CarasAlternadas(ResDocIdentidad.TipoDeDocumentoAnverso, ResDocIdentidad.TipoDeDocumentoReverso) Then
                        ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.ePermisoRedidenciaCaraA
                        ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.ePermisoRedidenciaCaraB
                        Dim rutaAuxiliar As String = ResDocIdentidad.RutaImagenAnverso
                        ResDocIdentidad.RutaImagenAnverso = ResDocIdentidad.RutaImagenReverso
                        ResDocIdentidad.RutaImagenReverso = rutaAuxiliar
                        ResDocIdentidad.CarasAlternadas = True
                        resultado = ObtenereePermisoResidencia(ResDocIdentidad, ImageIDCaraB, ImageIDCaraA)
                    Else
                        resultado = ObtenereePermisoResidencia(ResDocIdentidad, ImageIDCaraA, ImageIDCaraB)
                    End If
                    If glObtenerFoto Then
                        If ResDocIdentidad.CarasAlternadas Then                             'Ha sido leido rotando la imagen original
                            If Not ProcesarUnaSolaCara Then
                                ObtenerFotoDNI(ResDocIdentidad, ImageIDCaraB)
                            End If
                        Else
                            If ResDocIdentidad.TipoDeDocumentoAnverso <> obmezaTipoCarasDocumento.ePermisoRedidenciaCaraB Then
                                ObtenerFotoDNI(ResDocIdentidad, ImageIDCaraA)
                            End If
                        End If
                    End If

                    If glObtenerFirma Then
                        If ResDocIdentidad.CarasAlternadas Then                             'Ha sido leido rotando la imagen original
                            If Not ProcesarUnaSolaCara Then
                                ObtenerFirmaDNI(ResDocIdentidad, ImageIDCaraB)
                            End If
                        Else
                            If ResDocIdentidad.TipoDeDocumentoAnverso <> obmezaTipoCarasDocumento.ePermisoRedidenciaCaraB Then
                                ObtenerFirmaDNI(ResDocIdentidad, ImageIDCaraA)
                            End If
                        End If
                    End If

                    CorregirLetrasTipoDocumento_ePResidencia(ResDocIdentidad.LetrasTipoDocumentoMRZ)
                    ResDocIdentidad.CodigoPaisEmisor = "ESP"
                    ResDocIdentidad.NacionEmisora = "ESPAÑA"
                    ResDocIdentidad.CodigoPaisEmisorConfianza = 100

                Case obmezaTipoDocumento.PermisoResidencia
                    If (glObtenerTipoDocEspecifico <> obmezaTipoDocumento.Desconocido) AndAlso (ProcesarUnaSolaCara) AndAlso (glRehaciendoOCR = False) Then
                        If glProcesarUnaSolaCaraAnverso Then
                            ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.PermisoResidenciaCaraA
                        Else
                            ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.PermisoResidenciaCaraB
                        End If
                    End If
                    ' Two label sets share this type. When the front was labelled
                    ' PermisoResidenciaIRCaraB the swap uses the IR pair, otherwise the standard
                    ' pair. Class_ExtranjTomaDecisiones settles the fields on both paths, and its
                    ' Resultado is the one returned.
                    If glRehaciendoOCR = False AndAlso CarasAlternadas(ResDocIdentidad.TipoDeDocumentoAnverso, ResDocIdentidad.TipoDeDocumentoReverso) Then
                        If ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.PermisoResidenciaIRCaraB Then
                            ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.PermisoResidenciaIRCaraA
                            ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.PermisoResidenciaIRCaraB
                        Else
                            ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.PermisoResidenciaCaraA
                            ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.PermisoResidenciaCaraB
                        End If


                        Dim rutaAuxiliar As String = ResDocIdentidad.RutaImagenAnverso
                        ResDocIdentidad.RutaImagenAnverso = ResDocIdentidad.RutaImagenReverso
                        ResDocIdentidad.RutaImagenReverso = rutaAuxiliar
                        ResDocIdentidad.CarasAlternadas = True
                        resultado = ObtenerPermisoResidencia(ResDocIdentidad, ImageIDCaraB, ImageIDCaraA)
                        Dim TomaDescisiones As New Class_ExtranjTomaDecisiones(ResDocIdentidad)
                        resultado = TomaDescisiones.TomaDecisiones

                        If glObtenerFoto Then
                            ObtenerFotoDNI(ResDocIdentidad, ImageIDCaraB)
                        End If

                        If glObtenerFirma Then
                            ObtenerFirmaDNI(ResDocIdentidad, ImageIDCaraB)
                        End If
                    Else
                        resultado = ObtenerPermisoResidencia(ResDocIdentidad, ImageIDCaraA, ImageIDCaraB)
                        If resultado.Codigo = EResultado.ImagenVolteada Then Return resultado
                        Dim TomaDescisiones As New Class_ExtranjTomaDecisiones(ResDocIdentidad)
                        resultado = TomaDescisiones.TomaDecisiones
                        ' Both back-face labels, standard and IR, keep the photo and signature
                        ' from being taken from A.
                        If ResDocIdentidad.TipoDeDocumentoAnverso <> obmezaTipoCarasDocumento.PermisoResidenciaCaraB AndAlso ResDocIdentidad.TipoDeDocumentoAnverso <> obmezaTipoCarasDocumento.PermisoResidenciaIRCaraB Then
                            If glObtenerFoto Then
                                ObtenerFotoDNI(ResDocIdentidad, ImageIDCaraA)
                            End If

                            If glObtenerFirma Then
                                ObtenerFirmaDNI(ResDocIdentidad, ImageIDCaraA)
                            End If
                        End If
                    End If
                    ResDocIdentidad.LetrasTipoDocumentoMRZ = CorregirLetrasTipoDocumentoPResidencia(ResDocIdentidad.LetrasTipoDocumentoMRZ)
                    ResDocIdentidad.CodigoPaisEmisor = "ESP"
                    ResDocIdentidad.CodigoPaisEmisorConfianza = 100
                    ResDocIdentidad.NacionEmisora = "ESPAÑA"
                ' Like PermisoResidencia, but a flipped read does not return early, and an
                ' NIEEstudianteCaraB front also counts as a back face when deciding whether A
                ' holds the photo.
                Case obmezaTipoDocumento.NIE
                    If (glObtenerTipoDocEspecifico <> obmezaTipoDocumento.Desconocido) AndAlso (ProcesarUnaSolaCara) AndAlso (glRehaciendoOCR = False) Then
                        If glProcesarUnaSolaCaraAnverso Then
                            ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.NIECaraA
                        Else
                            ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.NIECaraB
                        End If
                    End If
                    If glRehaciendoOCR = False AndAlso CarasAlternadas(ResDocIdentidad.TipoDeDocumentoAnverso, ResDocIdentidad.TipoDeDocumentoReverso) Then
                        ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.NIECaraA
                        ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.NIECaraB
                        Dim rutaAuxiliar As String = ResDocIdentidad.RutaImagenAnverso
                        ResDocIdentidad.RutaImagenAnverso = ResDocIdentidad.RutaImagenReverso
                        ResDocIdentidad.RutaImagenReverso = rutaAuxiliar
                        ResDocIdentidad.CarasAlternadas = True
                        resultado = ObtenerNIE(ResDocIdentidad, ImageIDCaraB, ImageIDCaraA)
                        Dim TomaDescisiones As New Class_ExtranjTomaDecisiones(ResDocIdentidad)
                        resultado = TomaDescisiones.TomaDecisiones
                        If glObtenerFoto Then
                            ObtenerFotoDNI(ResDocIdentidad, ImageIDCaraB)
                        End If
                        If glObtenerFirma Then
                            ObtenerFirmaDNI(ResDocIdentidad, ImageIDCaraB)
                        End If
                    Else
                        resultado = ObtenerNIE(ResDocIdentidad, ImageIDCaraA, ImageIDCaraB)
                        Dim TomaDescisiones As New Class_ExtranjTomaDecisiones(ResDocIdentidad)
                        resultado = TomaDescisiones.TomaDecisiones
                        If ResDocIdentidad.TipoDeDocumentoAnverso <> obmezaTipoCarasDocumento.NIECaraB AndAlso ResDocIdentidad.TipoDeDocumentoAnverso <> obmezaTipoCarasDocumento.NIEEstudianteCaraB Then
                            If glObtenerFoto Then
                                ObtenerFotoDNI(ResDocIdentidad, ImageIDCaraA)
                            End If
                            If glObtenerFirma Then
                                ObtenerFirmaDNI(ResDocIdentidad, ImageIDCaraA)
                            End If
                        End If
                    End If
                    ResDocIdentidad.LetrasTipoDocumentoMRZ = "IX"
                    ResDocIdentidad.CodigoPaisEmisor = "ESP"
                    ResDocIdentidad.NacionEmisora = "ESPAÑA"
                    ResDocIdentidad.CodigoPaisEmisorConfianza = 100
                ' Both licence types go to TratarPermisoConducir, which also handles swapped
                ' faces.
                Case obmezaTipoDocumento.PermisoConducir, obmezaTipoDocumento.PermisoConducirExtranjero
                    resultado = TratarPermisoConducir(ResDocIdentidad, ImageIDCaraA, ImageIDCaraB)
                Case obmezaTipoDocumento.Extranjero
                    ' In ICAO-only mode a forced type replaces the record's type here. The Select
                    ' has already chosen this branch, so the rest of the Extranjero handling still
                    ' runs, and the later checks for PermisoConducir and DNIAntiguo hand off to
                    ' those readers.
                    If glLeerSoloICAO Then
                        If glObtenerTipoDocEspecifico <> obmezaTipoDocumento.Desconocido Then
                            ResDocIdentidad.TipoDeDocumento = glObtenerTipoDocEspecifico
                        End If
                    End If

                    ' Pattern detection runs on a clone, so a failed or different match leaves the
                    ' record's other fields alone. The two face labels are copied back only when
                    ' the clone's type equals the forced one; otherwise generic
                    ' ExtranjeroA/ExtranjeroB labels are set, just the front one in single-face
                    ' mode.
                    If glObtenerTipoDocEspecifico = obmezaTipoDocumento.Extranjero AndAlso glRehaciendoOCR = False Then
                        Dim auxDocIdentidad As obmezaDocumentoIdentidad = ResDocIdentidad.Clone
                        resultado = DetectarTipoPatron(auxDocIdentidad, ImageIDCaraA, ImageIDCaraB)
                        If resultado.Codigo = EResultado.Correcto Then
                            If auxDocIdentidad.TipoDeDocumento = glObtenerTipoDocEspecifico Then
                                ResDocIdentidad.TipoDeDocumentoAnverso = auxDocIdentidad.TipoDeDocumentoAnverso
                                ResDocIdentidad.TipoDeDocumentoReverso = auxDocIdentidad.TipoDeDocumentoReverso
                            End If

                        End If
                        If resultado.Codigo <> EResultado.Correcto OrElse auxDocIdentidad.TipoDeDocumento <> glObtenerTipoDocEspecifico Then
                            If ProcesarUnaSolaCara Then
                                If glProcesarUnaSolaCaraAnverso Then
                                    ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.ExtranjeroA
                                Else
                                    ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.ExtranjeroB
                                End If

                            Else
                                ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.ExtranjeroA
                                ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.ExtranjeroB
                            End If
                        End If
                    End If
                    If glLeerSoloICAO AndAlso glObtenerTipoDocEspecifico <> obmezaTipoDocumento.Extranjero Then
                        ' Both labels at 0 means no face has been identified yet.
                        If ResDocIdentidad.TipoDeDocumentoAnverso = 0 AndAlso ResDocIdentidad.TipoDeDocumentoReverso = 0 Then
                            ' For a specific forced type, a clone is matched as above. On failure,
                            ' labels come from the record's type (DNI, eDNI, NIE, NIEAntiguo,
                            ' PermisoResidencia), front only in single-face mode, and other types
                            ' keep both labels at 0. With no specific forced type, pattern
                            ' detection runs on the record itself.
                            If glObtenerTipoDocEspecifico <> obmezaTipoDocumento.Desconocido AndAlso glObtenerTipoDocEspecifico <> obmezaTipoDocumento.DocumentoIdentidad Then
                                Dim auxDocIdentidad As obmezaDocumentoIdentidad = ResDocIdentidad.Clone
                                resultado = DetectarTipoPatron(auxDocIdentidad, ImageIDCaraA, ImageIDCaraB)
                                If resultado.Codigo = EResultado.Correcto Then
                                    If auxDocIdentidad.TipoDeDocumento = glObtenerTipoDocEspecifico Then
                                        ResDocIdentidad.TipoDeDocumentoAnverso = auxDocIdentidad.TipoDeDocumentoAnverso
                                        ResDocIdentidad.TipoDeDocumentoReverso = auxDocIdentidad.TipoDeDocumentoReverso
                                    End If

                                End If
                                If resultado.Codigo <> EResultado.Correcto OrElse auxDocIdentidad.TipoDeDocumento <> glObtenerTipoDocEspecifico Then
                                    Select Case ResDocIdentidad.TipoDeDocumento
                                        Case obmezaTipoDocumento.DNI
                                            If ProcesarUnaSolaCara Then
                                                If glProcesarUnaSolaCaraAnverso Then
                                                    ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.DNICaraA
                                                Else
                                                    ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.DNICaraB
                                                End If
                                            Else
                                                ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.DNICaraA
                                                ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.DNICaraB
                                            End If
                                        Case obmezaTipoDocumento.eDNI
                                            If ProcesarUnaSolaCara Then
                                                If glProcesarUnaSolaCaraAnverso Then
                                                    ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.eDNICaraA
                                                Else
                                                    ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.eDNICaraB
                                                End If
                                            Else
                                                ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.eDNICaraA
                                                ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.eDNICaraB
                                            End If
                                        Case obmezaTipoDocumento.NIE
                                            If ProcesarUnaSolaCara Then
                                                If glProcesarUnaSolaCaraAnverso Then
                                                    ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.NIECaraA
                                                Else
                                                    ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.NIECaraB
                                                End If
                                            Else
                                                ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.NIECaraA
                                                ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.NIECaraB
                                            End If
                                        Case obmezaTipoDocumento.NIEAntiguo
                                            If ProcesarUnaSolaCara Then
                                                If glProcesarUnaSolaCaraAnverso Then
                                                    ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.NIEAntiguoCaraA
                                                Else
                                                    ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.NIEAntiguoCaraB
                                                End If
                                            Else
                                                ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.NIEAntiguoCaraA
                                                ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.NIEAntiguoCaraB
                                            End If
                                        Case obmezaTipoDocumento.PermisoResidencia
                                            If ProcesarUnaSolaCara Then
                                                If glProcesarUnaSolaCaraAnverso Then
                                                    ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.PermisoResidenciaCaraA
                                                Else
                                                    ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.PermisoResidenciaCaraB
                                                End If
                                            Else
                                                ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.PermisoResidenciaCaraA
                                                ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.PermisoResidenciaCaraB
                                            End If
                                    End Select
                                End If
                            Else
                                DetectarTipoPatron(ResDocIdentidad, ImageIDCaraA, ImageIDCaraB)

                            End If
                        End If
                        ' A record now typed PermisoConducir or DNIAntiguo goes to its own reader,
                        ' and the function returns at once, skipping nationality and the MRZ
                        ' rebuild.
                        If ResDocIdentidad.TipoDeDocumento = obmezaTipoDocumento.PermisoConducir Then
                            resultado = TratarPermisoConducir(ResDocIdentidad, ImageIDCaraA, ImageIDCaraB)
                            Return resultado
                        ElseIf ResDocIdentidad.TipoDeDocumento = obmezaTipoDocumento.DNIAntiguo Then
                            resultado = TratarDNIAntiguo(ResDocIdentidad, ImageIDCaraA, ImageIDCaraB)
                            Return resultado
                        End If

                    End If
                    ' A Colombian back face in either label is read through its PDF417 barcode. In
                    ' single-face mode the barcode is read from A. With swapped faces, labels and
                    ' paths are exchanged, the barcode is read from A (the back) and photo and
                    ' signature come from B. Without a swap, the barcode comes from B and photo
                    ' and signature from A.
                    If ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.IDColombiaCaraB OrElse ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.IDColombiaCaraB Then
                        Dim Obtener_Colombiano_Pdf417 As New Obtener_Colombiano_Pdf417
                        Obtener_Colombiano_Pdf417.ResDocIdentidad = ResDocIdentidad
                        If ProcesarUnaSolaCara Then
                            Obtener_Colombiano_Pdf417.ImageIDOriginal = ImageIDCaraA

                        Else
                            If glRehaciendoOCR = False AndAlso CarasAlternadas(ResDocIdentidad.TipoDeDocumentoAnverso, ResDocIdentidad.TipoDeDocumentoReverso) Then
                                Dim intAuxiliarTipoDocCara As Integer = 0
                                intAuxiliarTipoDocCara = ResDocIdentidad.TipoDeDocumentoAnverso
                                ResDocIdentidad.TipoDeDocumentoAnverso = ResDocIdentidad.TipoDeDocumentoReverso
                                ResDocIdentidad.TipoDeDocumentoReverso = intAuxiliarTipoDocCara
                                Dim rutaAuxiliar As String = ResDocIdentidad.RutaImagenAnverso
                                ResDocIdentidad.RutaImagenAnverso = ResDocIdentidad.RutaImagenReverso
                                ResDocIdentidad.RutaImagenReverso = rutaAuxiliar
                                ResDocIdentidad.CarasAlternadas = True
                                Obtener_Colombiano_Pdf417.ImageIDOriginal = ImageIDCaraA
                                If glObtenerFoto Then
                                    ObtenerFotoDNI(ResDocIdentidad, ImageIDCaraB)
                                End If

                                If glObtenerFirma Then
                                    ObtenerFirmaDNI(ResDocIdentidad, ImageIDCaraB)
                                End If
                            Else
                                Obtener_Colombiano_Pdf417.ImageIDOriginal = ImageIDCaraB
                                If glObtenerFoto Then
                                    ObtenerFotoDNI(ResDocIdentidad, ImageIDCaraA)
                                End If

                                If glObtenerFirma Then
                                    ObtenerFirmaDNI(ResDocIdentidad, ImageIDCaraA)
                                End If
                            End If
                        End If

                        resultado = Obtener_Colombiano_Pdf417.Obtener_Datos_Colombiano_CaraB
                    ElseIf glRehaciendoOCR = False AndAlso ProcesarUnaSolaCara = False AndAlso CarasAlternadas(ResDocIdentidad.TipoDeDocumentoAnverso, ResDocIdentidad.TipoDeDocumentoReverso) Then
                        'Son documentos de extranjeros, aunque se puede dar el caso de documentos antiguos espannoles
                        If ResDocIdentidad.TipoDeDocumentoAnverso < 24 OrElse ResDocIdentidad.TipoDeDocumentoReverso < 24 Then
                            If glLeerSoloICAO = False Then
                                ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.ExtranjeroA
                                ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.ExtranjeroB
                                GoTo Continuar
                            End If
                        End If
                        Dim intAuxiliarTipoDocCara As Integer = 0
                        intAuxiliarTipoDocCara = ResDocIdentidad.TipoDeDocumentoAnverso
                        ResDocIdentidad.TipoDeDocumentoAnverso = ResDocIdentidad.TipoDeDocumentoReverso
                        ResDocIdentidad.TipoDeDocumentoReverso = intAuxiliarTipoDocCara
Continuar:
                        Dim rutaAuxiliar As String = ResDocIdentidad.RutaImagenAnverso
                        ResDocIdentidad.RutaImagenAnverso = ResDocIdentidad.RutaImagenReverso
                        ResDocIdentidad.RutaImagenReverso = rutaAuxiliar
                        ResDocIdentidad.CarasAlternadas = True
                        resultado = ObtenereDIExtranjeros(ResDocIdentidad, ImageIDCaraB, ImageIDCaraA)
                        Dim TomaDescisiones As New Class_ExtranjTomaDecisiones(ResDocIdentidad)
                        ' TomaDecisiones_DocExtranjeros settles the fields, and its Resultado
                        ' replaces the reader's. Photo and signature come from B, which holds the
                        ' front after the swap.
                        resultado = TomaDescisiones.TomaDecisiones_DocExtranjeros

                        If glObtenerFoto Then
                            ObtenerFotoDNI(ResDocIdentidad, ImageIDCaraB)
                        End If

                        If glObtenerFirma Then
                            ObtenerFirmaDNI(ResDocIdentidad, ImageIDCaraB)
                        End If

                    Else
                        ' Without a swap, labels both below 24 are replaced by the generic pair
                        ' when ICAO-only mode is off and the forced type is Extranjero or
                        ' Desconocido. The reader then gets A, B in order.
                        If ResDocIdentidad.TipoDeDocumentoAnverso < 24 AndAlso ResDocIdentidad.TipoDeDocumentoReverso < 24 AndAlso glLeerSoloICAO = False Then
                            If glObtenerTipoDocEspecifico = obmezaTipoDocumento.Extranjero OrElse glObtenerTipoDocEspecifico = obmezaTipoDocumento.Desconocido Then
                                ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.ExtranjeroA
                                ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.ExtranjeroB
                            End If
                        End If
                        resultado = ObtenereDIExtranjeros(ResDocIdentidad, ImageIDCaraA, ImageIDCaraB)
                        Dim TomaDescisiones As New Class_ExtranjTomaDecisiones(ResDocIdentidad)
                        resultado = TomaDescisiones.TomaDecisiones_DocExtranjeros

                        ' Photo and signature come from A unless its label is a back face:
                        ' ExtranjeroB, or any label ModDetectarTipoDocumento.EsCaraB accepts.
                        If ResDocIdentidad.TipoDeDocumentoAnverso <> obmezaTipoCarasDocumento.ExtranjeroB AndAlso Not ModDetectarTipoDocumento.EsCaraB(ResDocIdentidad.TipoDeDocumentoAnverso) Then
                            If glObtenerFoto Then
                                ObtenerFotoDNI(ResDocIdentidad, ImageIDCaraA)
                            End If

                            If glObtenerFirma Then
                                ObtenerFirmaDNI(ResDocIdentidad, ImageIDCaraA)
                            End If
                        End If
                    End If
                    ResDocIdentidad.LetrasTipoDocumentoMRZ = CorregirLetrasTipoDocumentoExtranjeros(ResDocIdentidad.LetrasTipoDocumentoMRZ)
                    ' Italian and Lithuanian residence permits, recognised by either face label,
                    ' get a fixed issuer. Other foreign documents keep whatever issuer the reader
                    ' found.
                    If ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.PermisoResidenciaItaliaCaraA OrElse
                        ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.PermisoResidenciaItaliaCaraB OrElse
                        ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.PermisoResidenciaItaliaCaraA OrElse
                        ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.PermisoResidenciaItaliaCaraB Then

                        ResDocIdentidad.CodigoPaisEmisor = "ITA"
                        ResDocIdentidad.CodigoPaisEmisorConfianza = 100
                        ResDocIdentidad.NacionEmisora = "ITALIA"
                    ElseIf ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.PermisoResidenciaLituaniaCaraA OrElse
                        ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.PermisoResidenciaLituaniaCaraB OrElse
                        ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.PermisoResidenciaLituaniaCaraA OrElse
                        ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.PermisoResidenciaLituaniaCaraB Then

                        ResDocIdentidad.CodigoPaisEmisor = "LTU"
                        ResDocIdentidad.CodigoPaisEmisorConfianza = 100
                        ResDocIdentidad.NacionEmisora = "LITUANIA"
                    End If
                Case obmezaTipoDocumento.NIEVerde
                    ' NIEVerde records go to TratarNIEVerde, which handles face swaps and the
                    ' Spanish issuer.
                    resultado = TratarNIEVerde(ResDocIdentidad, ImageIDCaraA, ImageIDCaraB)
                Case obmezaTipoDocumento.Cheque
                    Dim auxCheque As New Obtener_Cheques
                    resultado = auxCheque.ProcesarCheque(ResDocIdentidad, ImageIDCaraA, ImageIDCaraB)
                    ' An OCR failure on a cheque turns the front, and the back when present, 180
                    ' degrees through RotarDocumentoidentidad, and the cheque is read once more.
                    ' The second read's result is returned as it is.
                    If resultado.Codigo = EResultado.ErrorOCR Then
                        Dim objRotar As New RotarDocumentoidentidad(ResDocIdentidad, True)
                        resultado = objRotar.RotarCara180Grados(ImageIDCaraA)
                        If ImageIDCaraB > 0 Then
                            Dim objRotarReverso As New RotarDocumentoidentidad(ResDocIdentidad, False)
                            resultado = objRotarReverso.RotarCara180Grados(ImageIDCaraB)
                        End If
                        resultado = auxCheque.ProcesarCheque(ResDocIdentidad, ImageIDCaraA, ImageIDCaraB)
                    End If
                ' One reader object serves both sides. The front is read first; in two-face mode
                ' with a back handle, the back is then read with ProcesarCaraB True, and its
                ' Resultado replaces the front's. NumeroDocumento is emptied before any reading.
                Case obmezaTipoDocumento.CodigoBarras1D, obmezaTipoDocumento.CodigoBarrasDataMatrix,
                    obmezaTipoDocumento.CodigoBarrasPDF417, obmezaTipoDocumento.CodigoBarrasQR
                    'El tipo de documento se lo tiene que pasar el invocador
                    Dim ObtenerCodigoBarras As New Obtener_CodigoBarras()
                    ResDocIdentidad.NumeroDocumento = String.Empty
                    ObtenerCodigoBarras.ResDocIdentidad = ResDocIdentidad

                    'Si está marcado a presenta solo una cara, solo se hace la A
                    If ProcesarUnaSolaCara Then
                        ObtenerCodigoBarras.ImageIDOriginal = ImageIDCaraA
                        ObtenerCodigoBarras.ProcesarCaraB = False
                        resultado = ObtenerCodigoBarras.ObtenerDatos()
                    Else
                        ObtenerCodigoBarras.ImageIDOriginal = ImageIDCaraA
                        resultado = ObtenerCodigoBarras.ObtenerDatos()

                        'Si está marcado con que existe la segunda cara se procesa
                        If Not IsNothing(ImageIDCaraB) AndAlso ImageIDCaraB > 0 Then
                            ObtenerCodigoBarras.ImageIDOriginal = ImageIDCaraB
                            ObtenerCodigoBarras.ProcesarCaraB = True
                            resultado = ObtenerCodigoBarras.ObtenerDatos
                        End If
                    End If
            End Select

            'Calculo y obtencion de la nacionalidad
            If Not String.IsNullOrEmpty(ResDocIdentidad.CodigoPais) Then
                ResDocIdentidad.Nacionalidad = Diccionarios.PaisesInformacion.ObtenerNacionalidadDesdeTrigrama(ResDocIdentidad.CodigoPais)
            End If
            ' The MRZ is rebuilt from the final record. For passports this may be the merged
            ' record that replaced the original.
            glProcesarMRZ.DocId = ResDocIdentidad
            glProcesarMRZ.ReconstruirMRZs()

        Catch ex As Exception
            ' The error replaces any earlier result. The record keeps whatever fields had been
            ' filled before the exception.
            resultado.Codigo = EResultado.General
            resultado.Texto = ex.Message
        End Try

        Return resultado
    End Function

    ''' <summary>
    ''' Classifies and reads documents from image handles already in memory, such as scanner output
    ''' or the pieces cut by ProcesarCarpeta. It uses the same size tests, face labelling and
    ''' front/back pairing as ProcesarCarpeta, but rotates only in memory. Each image it uses is
    ''' written afterwards as strNombreArchivos_NNN.jpg at quality 75, NNN being the image's index.
    ''' The handles it consumes are released here, and progress values carry an offset of 200.
    ''' </summary>
    Public Function ProcesarMemoriaDesdeEscaner(ByRef gDocumentosProcesados As List(Of IntnDocumentoIdentidad),
                                                ByVal ImageIDs() As Integer,
                                                Optional ByVal strNombreArchivos As String = "",
                                                Optional sBackWorker As System.ComponentModel.BackgroundWorker = Nothing) As Resultado

        Dim DocIdentidad As obmezaDocumentoIdentidad
        Dim intAnverso As Integer
        Dim TipoDoc As obmezaTipoDocumento = obmezaTipoDocumento.Desconocido
        Dim TipoDocumentoTamaño As obmezaTipoDocumento = obmezaTipoDocumento.NoEsDocumentodeIdentidad
        Dim blnHayPermisoCodigoBarras As Boolean = False
        ' Set per iteration when a passport's following image is to be skipped; it changes how far
        ' archivos advances at the end of the loop.
        Dim blnBorrarCaratulaPasaportesDuplex As Boolean = False
        Dim resultadoGeneral As New Resultado
        resultadoGeneral.Codigo = EResultado.Correcto
        Try
            Dim imaganecaraA As Integer = 0
            Dim imagenCaraB As Integer = 0

            ' Permission is read once. It decides both whether large images are read by barcode
            ' and whether the multi-document shortcut below applies.
            blnHayPermisoCodigoBarras = (New obmezaIdentidad).Configuracion.ComprobarPermisoLecturaCodigosBarras      'Esto es para no hacer el OMR si no esta permitido

            RaiseEvent ProcesoIniciado(ImageIDs.Length)
            Dim archivos As Integer = 0
            Dim porcentaje As Integer
            If Not sBackWorker Is Nothing AndAlso sBackWorker.WorkerReportsProgress = True Then
                ' Two initial reports: 200, then the image count plus 200, so 6 images give 206.
                ' Later reports add 200 to a percentage.
                sBackWorker.ReportProgress(200)
                sBackWorker.ReportProgress(ImageIDs.Length + 200)

            End If
            While archivos <= ImageIDs.GetUpperBound(0)
                blnBorrarCaratulaPasaportesDuplex = False
                If Not sBackWorker Is Nothing AndAlso sBackWorker.CancellationPending = True Then
                    Exit Function
                End If

                DocIdentidad = New obmezaDocumentoIdentidad

                imaganecaraA = ImageIDs(archivos)
                dAnchoCentimetros = oGdPictureImaging.GetWidthInches(imaganecaraA) * 2.54
                dAltoCentimetros = oGdPictureImaging.GetHeightInches(imaganecaraA) * 2.54
                ' Large images are neither split nor read here. With glObtenerVariosDocumentos set
                ' and no barcode permission, they are recorded as unknown; in two-face mode they
                ' take the next image as their back, unless this is the last one.
                If glObtenerVariosDocumentos AndAlso EsTamannoMasGrandeDocConocido(dAnchoCentimetros, dAltoCentimetros) AndAlso Not blnHayPermisoCodigoBarras Then
                    DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Desconocido        'Documento de Tipo Desconocido

                    DocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.Desconocido        'Documento de Tipo Desconocido

                    DocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.Desconocido        'Documento de Tipo Desconocido

                    If Not ProcesarUnaSolaCara AndAlso archivos < ImageIDs.GetUpperBound(0) Then
                        imagenCaraB = ImageIDs(archivos + 1)
                        archivos = archivos + 1
                    End If
                Else
                    If dAnchoCentimetros < dAltoCentimetros Then
                        ' Same vertical passport shortcut as ProcesarCarpeta: the jump skips the
                        ' rotations below.
                        If (EsPasaporteVerticalSinRecortar(dAnchoCentimetros, dAltoCentimetros) OrElse EsPasaporteVerticalA5MalRecortado(dAnchoCentimetros, dAltoCentimetros)) Then
                            If Not EsTamannoLamparaAvisionA5(dAnchoCentimetros, dAltoCentimetros) Then
                                DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Pasaporte
                                GoTo Sigue
                            End If
                        End If
                    End If

                    ' AndAlso binds tighter than OrElse, so this reads as (portrait, not larger
                    ' than a known document, not lamp-sized, size type Desconocido) OR horizontal
                    ' passport size. A landscape image of horizontal passport size meets the
                    ' second arm alone and is also turned 90 degrees and marked Pasaporte.
                    If dAnchoCentimetros < dAltoCentimetros AndAlso Not EsTamannoMasGrandeDocConocido(dAnchoCentimetros, dAltoCentimetros) AndAlso
                        Not EsTamannoLamparaFujitsuFi6x(dAnchoCentimetros, dAltoCentimetros) AndAlso
                        Not EsTamannoLamparaAvisionA5(dAnchoCentimetros, dAltoCentimetros) AndAlso
                        DetectarTipoPorTamaño(dAnchoCentimetros, dAltoCentimetros) = obmezaTipoDocumento.Desconocido OrElse
                        (EsPasaporteHorizontalSinRecortar(dAnchoCentimetros, dAltoCentimetros) OrElse EsPasaportehorintalA5MalRecortado(dAnchoCentimetros, dAltoCentimetros)) Then
                        DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Pasaporte
                        intAnverso = (DocIdentidad.RotacionCaraA + 90) Mod 360
                        ' Rotations here change only the image in memory. The turned image reaches
                        ' disk through the JPEG save at the end of the iteration.
                        oGdPictureImaging.Rotate(imaganecaraA, Drawing.RotateFlipType.Rotate90FlipNone)
                        DocIdentidad.RotacionCaraA = intAnverso
                        Dim auxiliar As Double = dAltoCentimetros
                        dAltoCentimetros = dAnchoCentimetros
                        dAnchoCentimetros = auxiliar
                    ElseIf dAnchoCentimetros < dAltoCentimetros Then
                        If Not EsTamannoMasGrandeDocConocido(dAnchoCentimetros, dAltoCentimetros) AndAlso
                            Not EsTamannoLamparaFujitsuFi6x(dAnchoCentimetros, dAltoCentimetros) AndAlso
                            Not EsTamannoLamparaAvisionA5(dAnchoCentimetros, dAltoCentimetros) Then

                            ' Portrait images with a recognised size are turned upright here
                            ' without being marked as passports. Heights from 12.35 to 12.9 cm get
                            ' a 270-degree turn, with RotacionCaraA set to 270 outright rather
                            ' than accumulated. So 8.6 x 12.6 cm takes that path, while 8.6 x 13.5
                            ' cm gets the 90-degree turn, 0 becoming 90.
                            If dAltoCentimetros >= 12.35 AndAlso dAltoCentimetros <= 12.9 Then  'Caso de Avision A5 rotada Anti horario
                                'Girar antihorario
                                intAnverso = 270
                                oGdPictureImaging.Rotate(imaganecaraA, Drawing.RotateFlipType.Rotate270FlipNone)
                                DocIdentidad.RotacionCaraA = intAnverso
                            Else
                                intAnverso = (DocIdentidad.RotacionCaraA + 90) Mod 360
                                oGdPictureImaging.Rotate(imaganecaraA, Drawing.RotateFlipType.Rotate90FlipNone)
                                DocIdentidad.RotacionCaraA = intAnverso
                            End If
                            Dim auxiliar As Double = dAltoCentimetros
                            dAltoCentimetros = dAnchoCentimetros
                            dAnchoCentimetros = auxiliar
                        End If
                    End If
Sigue:

                    ' Str puts a leading space before non-negative numbers, which Trim removes
                    ' before RellenaCerosIzda is applied with width 3. Every file this function
                    ' writes is named the same way from its image index.
                    DocIdentidad.RutaImagenAnverso = strNombreArchivos & "_" & RellenaCerosIzda(Trim(Str(archivos)), 3) & ".jpg"
                    If DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Pasaporte Then
                    Else
                        If glObtenerTipoDocEspecifico = obmezaTipoDocumento.Desconocido Then
                            ' Same classification as ProcesarCarpeta: a page larger than a known
                            ' document is typed by barcode when permitted, else marked
                            ' NoEsDocumentodeIdentidad. TipoDocumentoTamaño, declared outside the
                            ' loop, keeps a found barcode type for later back images.
                            If EsTamannoMasGrandeDocConocido(dAnchoCentimetros, dAltoCentimetros) Then
                                TipoDocumentoTamaño = obmezaTipoDocumento.NoEsDocumentodeIdentidad
                                If blnHayPermisoCodigoBarras Then
                                    'Si es un código de Barras Detectamos su tamaño
                                    Dim CodBarras As New Obtener_CodigoBarras()
                                    CodBarras.ImageIDOriginal = imaganecaraA
                                    DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Desconocido
                                    CodBarras.ResDocIdentidad = DocIdentidad
                                    TipoDocumentoTamaño = CodBarras.DetectarTipoCodBarras()
                                End If

                                If TipoDocumentoTamaño = obmezaTipoDocumento.NoEsDocumentodeIdentidad OrElse blnHayPermisoCodigoBarras = False Then
                                    DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.NoEsDocumentodeIdentidad
                                End If

                            ElseIf EsTamannoLamparaFujitsuFi6x(dAnchoCentimetros, dAltoCentimetros) OrElse EsTamannoLamparaAvisionA5(dAnchoCentimetros, dAltoCentimetros) Then
                                Dim objDectary As New obmezaDetectarCarasBlancoNegras
                                objDectary._ImageId = imaganecaraA
                                If objDectary.Detectar_CaraVacia Then
                                    DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.NoEsDocumentodeIdentidad
                                    DocIdentidad.NumeroDocumento = "Imagen sin documento"
                                End If
                            Else
                                DocIdentidad.TipoDeDocumento = DetectarTipoPorTamaño(dAnchoCentimetros, dAltoCentimetros)

                                'Si es DNI o Pasaporte directamente no es
                                If DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Pasaporte Then
                                    If dAnchoCentimetros < 12.4 AndAlso dAltoCentimetros < 10.3 Then   'Caso particular de pasaportes francés, aleman y rumano. Acabamos de detectar alguno de ellos por tamaño.
                                        Dim resultadoAuxiliar As New Resultado
                                        Dim imagenAux As Integer = imaganecaraA
                                        ' VB names ignore case, so ImagenCaraB here is the local
                                        ' imagenCaraB, which hides the shared field; it is still 0
                                        ' because no back has been read yet. Whatever
                                        ' DetectarTipoPatron leaves in the copies becomes the
                                        ' current handles.
                                        Dim auximagenB As Integer = ImagenCaraB
                                        resultadoAuxiliar = DetectarTipoPatron(DocIdentidad, imagenAux, auximagenB)       'Caso particular de pasaportes francés, aleman y rumano. Acabamos de detectar alguno de ellos por tamaño.
                                        ImagenCaraB = auximagenB
                                        imaganecaraA = imagenAux
                                        If resultadoAuxiliar.Codigo > EResultado.Correcto OrElse DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Desconocido OrElse
                                            (DocIdentidad.TipoDeDocumentoAnverso <> obmezaTipoCarasDocumento.IDFranciaCaraA AndAlso DocIdentidad.TipoDeDocumentoAnverso <> obmezaTipoCarasDocumento.IDAlemaniaAntiguoCaraA AndAlso DocIdentidad.TipoDeDocumentoAnverso <> obmezaTipoCarasDocumento.IDRumaniaCaraA) Then
                                            DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Pasaporte
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            DocIdentidad.TipoDeDocumento = glObtenerTipoDocEspecifico

                        End If
                    End If

                    Select Case DocIdentidad.TipoDeDocumento
                        Case obmezaTipoDocumento.Pasaporte
                            DocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.PasaporteEspanol
                        Case obmezaTipoDocumento.DNIAntiguo
                            DocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.DNIAntiguoCaraA
                        Case obmezaTipoDocumento.NoEsDocumentodeIdentidad
                            DocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.NoEsDocumentodeIdentidad
                        Case obmezaTipoDocumento.DNI
                            ' RutaImagenReverso is still empty at this point, so in two-face mode
                            ' the OCR test also decides whether the first image shows DNICaraA or
                            ' DNICaraB.
                            If (ProcesarUnaSolaCara = True AndAlso glObtenerTipoDocEspecifico = obmezaTipoDocumento.Desconocido) _
                                OrElse (ProcesarUnaSolaCara = False AndAlso String.IsNullOrEmpty(DocIdentidad.RutaImagenReverso)) Then

                                Dim esA As Boolean = False
                                Dim objDetectarCaraB As New DetectarSiAnversoReversoCara
                                objDetectarCaraB.OCrDetectar_EsCaraB(imaganecaraA, esA)
                                If esA = True Then
                                    DocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.DNICaraA
                                Else
                                    DocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.DNICaraB
                                End If
                            Else
                                DocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.DNICaraA
                            End If
                        Case obmezaTipoDocumento.eDNI
                    End Select

                    ' Passports are read from the front image alone, and the next image becomes
                    ' the next front. The exception is when glBorrarCaratulaPasaportesDuplex is
                    ' set in two-face mode and Pasaporte is not forced: then the next image is
                    ' skipped.
                    If DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Pasaporte Then
                        resultadoGeneral = ProcesarArchivo(DocIdentidad, imaganecaraA)
                        If glBorrarCaratulaPasaportesDuplex _
                            AndAlso Not ProcesarUnaSolaCara AndAlso glObtenerTipoDocEspecifico <> obmezaTipoDocumento.Pasaporte Then
                            blnBorrarCaratulaPasaportesDuplex = True
                        End If
                    ElseIf ProcesarUnaSolaCara = True Then
                        If DocIdentidad.TipoDeDocumento <> obmezaTipoDocumento.NoEsDocumentodeIdentidad Then
                            resultadoGeneral = ProcesarArchivo(DocIdentidad, imaganecaraA, imagenCaraB)
                            ' A flipped single image is turned 180 degrees, its type and labels
                            ' are reset to Desconocido, and it is read again from scratch.
                            ' ProcesarCarpeta, by contrast, retries with the type it already had.
                            If resultadoGeneral.Codigo = EResultado.ImagenVolteada Then

                                Dim rotar As New RotarDocumentoidentidad(DocIdentidad, True)
                                resultadoGeneral = rotar.RotarCara180Grados(imaganecaraA)
                                DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Desconocido        'Documento de Tipo Desconocido

                                DocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.Desconocido        'Documento de Tipo Desconocido

                                DocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.Desconocido        'Documento de Tipo Desconocido

                                resultadoGeneral = ProcesarArchivo(DocIdentidad, imaganecaraA, imagenCaraB)
                            End If
                        End If
                    Else
                        ' When the front is the last image it is read alone and the loop ends at
                        ' once. This path releases the handle without the JPEG save or the
                        ' progress report that other records get.
                        If archivos >= ImageIDs.GetUpperBound(0) Then
                            resultadoGeneral = ProcesarArchivo(DocIdentidad, imaganecaraA)
                            oGdPictureImaging.ReleaseGdPictureImage(imaganecaraA)
                            gDocumentosProcesados.Add(DocIdentidad)
                            RaiseEvent ElementoProcesado(DocIdentidad)
                            Exit While
                        Else
                            archivos = archivos + 1
                            imagenCaraB = ImageIDs(archivos)
                            DocIdentidad.RutaImagenReverso = strNombreArchivos & "_" & RellenaCerosIzda(Trim(Str(archivos)), 3) & ".jpg"
                            dAnchoCentimetros = oGdPictureImaging.GetWidthInches(imagenCaraB) * 2.54
                            dAltoCentimetros = oGdPictureImaging.GetHeightInches(imagenCaraB) * 2.54
                            ' A portrait back that is not larger than a known document is turned
                            ' 270 degrees in memory and its sizes swapped. ProcesarArchivo sees
                            ' the back's upright size through the shared fields, and RotacionCaraB
                            ' goes from 0 to 270.
                            If dAnchoCentimetros < dAltoCentimetros Then
                                If Not EsTamannoMasGrandeDocConocido(dAnchoCentimetros, dAltoCentimetros) Then
                                    oGdPictureImaging.Rotate(imagenCaraB, Drawing.RotateFlipType.Rotate270FlipNone)
                                    Dim anversoReverso As Integer = (DocIdentidad.RotacionCaraB + 270) Mod 360
                                    DocIdentidad.RotacionCaraB = anversoReverso
                                    Dim auxiliar As Double = dAltoCentimetros
                                    dAltoCentimetros = dAnchoCentimetros
                                    dAnchoCentimetros = auxiliar
                                End If

                            End If
                            If glObtenerTipoDocEspecifico = obmezaTipoDocumento.Desconocido Then

                                ' Barcode typing of a large back requires permission. A barcode
                                ' type already found on an earlier large page is reused instead of
                                ' reading again.
                                If EsTamannoMasGrandeDocConocido(dAnchoCentimetros, dAltoCentimetros) AndAlso blnHayPermisoCodigoBarras <> False Then

                                    If TipoDocumentoTamaño = obmezaTipoDocumento.NoEsDocumentodeIdentidad Then
                                        Dim CodBarras As New Obtener_CodigoBarras()
                                        CodBarras.ImageIDOriginal = imagenCaraB
                                        CodBarras.ResDocIdentidad = DocIdentidad
                                        TipoDoc = CodBarras.DetectarTipoCodBarras()
                                        TipoDocumentoTamaño = TipoDoc
                                    Else
                                        TipoDoc = TipoDocumentoTamaño
                                    End If

                                Else
                                    TipoDoc = DetectarTipoPorTamaño(dAnchoCentimetros, dAltoCentimetros)
                                End If
                            Else
                                TipoDoc = glObtenerTipoDocEspecifico
                            End If

                            ' Matching front and back types, other than PermisoConducir, go
                            ' straight to ProcesarArchivo. Mismatches are resolved as in
                            ' ProcesarCarpeta, with the differences noted per case.
                            If TipoDoc = DocIdentidad.TipoDeDocumento AndAlso TipoDoc <> obmezaTipoDocumento.PermisoConducir Then
                                resultadoGeneral = ProcesarArchivo(DocIdentidad, imaganecaraA, imagenCaraB)
                            Else
                                Select Case TipoDoc
                                    Case obmezaTipoDocumento.NoEsDocumentodeIdentidad
                                    ' A back typed NoEsDocumentodeIdentidad or Pasaporte triggers
                                    ' no reading here. Unlike ProcesarCarpeta, the Pasaporte case
                                    ' does not step archivos back, so the record is added with
                                    ' both images consumed and unread.
                                    Case obmezaTipoDocumento.Pasaporte
                                    ' For an old DNI back, archivos steps back and imagenCaraB is
                                    ' zeroed. The save block below then treats the record as
                                    ' single-faced, and the next iteration reads this image as a
                                    ' new front; the front itself is not read.
                                    Case obmezaTipoDocumento.DNIAntiguo
                                        'Deberia ser 2 documentos
                                        archivos = archivos - 1  'Solo hay un DNIAntiguo
                                        imagenCaraB = 0
                                    ' The DNI, PermisoConducir and remaining cases follow
                                    ' ProcesarCarpeta exactly. A DNI back fixes an unknown or
                                    ' licence front as DNI with opposite labels. A licence back
                                    ' turns an unknown front into DNI, resets a licence front to
                                    ' Desconocido, or re-detects another front on its own before
                                    ' labelling the back opposite.
                                    Case obmezaTipoDocumento.DNI
                                        If DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Desconocido Or DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.PermisoConducir Then
                                            DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.DNI
                                            DocIdentidad.TipoDeDocumentoAnverso = GetCaraContrariaMismoDoc(TipoDoc)
                                            DocIdentidad.TipoDeDocumentoReverso = TipoDoc
                                            resultadoGeneral = ProcesarArchivo(DocIdentidad, imaganecaraA, imagenCaraB)
                                        Else
                                            resultadoGeneral = ProcesarArchivo(DocIdentidad, imaganecaraA, imagenCaraB)
                                        End If
                                    Case obmezaTipoDocumento.PermisoConducir
                                        If DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Desconocido Then
                                            DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.DNI
                                            DocIdentidad.TipoDeDocumentoReverso = GetCaraContrariaMismoDoc(DocIdentidad.TipoDeDocumentoAnverso)
                                        ElseIf DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.PermisoConducir Then
                                            DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Desconocido
                                        Else
                                            Dim inte As Integer = 0
                                            resultadoGeneral = DetectarTipoPatron(DocIdentidad, imaganecaraA, inte)
                                            DocIdentidad.TipoDeDocumentoReverso = GetCaraContrariaMismoDoc(DocIdentidad.TipoDeDocumentoAnverso)
                                        End If
                                        resultadoGeneral = ProcesarArchivo(DocIdentidad, imaganecaraA, imagenCaraB)
                                    Case Else
                                        If DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.PermisoConducir Then
                                            DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.Desconocido
                                        End If
                                        resultadoGeneral = ProcesarArchivo(DocIdentidad, imaganecaraA, imagenCaraB)
                                End Select
                            End If
                        End If
                    End If
                End If
                ' Unless only data is wanted, the images this record used are written as JPEG at
                ' quality 75 and then released. With glObtenerSoloDatos set they are only
                ' released.
                If glObtenerSoloDatos = False Then
                    If imagenCaraB > 0 AndAlso archivos > 0 Then
                        ' Front at index 4, back at 5 (archivos = 5): normally image 4 goes to
                        ' _004.jpg as anverso and image 5 to _005.jpg as reverso. After a face
                        ' swap the anverso path is _005.jpg written from the back handle and the
                        ' reverso _004.jpg from the front handle, so each file name keeps the
                        ' index of the image written to it.
                        If DocIdentidad.CarasAlternadas Then
                            DocIdentidad.RutaImagenAnverso = strNombreArchivos & "_" & RellenaCerosIzda(Trim(Str(archivos)), 3) & ".jpg"
                            oGdPictureImaging.SaveAsJPEG(imagenCaraB, DocIdentidad.RutaImagenAnverso, 75)
                            DocIdentidad.RutaImagenReverso = strNombreArchivos & "_" & RellenaCerosIzda(Trim(Str(archivos - 1)), 3) & ".jpg"
                            oGdPictureImaging.SaveAsJPEG(imaganecaraA, DocIdentidad.RutaImagenReverso, 75)
                        Else
                            DocIdentidad.RutaImagenAnverso = strNombreArchivos & "_" & RellenaCerosIzda(Trim(Str(archivos - 1)), 3) & ".jpg"
                            oGdPictureImaging.SaveAsJPEG(ImageIDs(archivos - 1), DocIdentidad.RutaImagenAnverso, 75)
                            DocIdentidad.RutaImagenReverso = strNombreArchivos & "_" & RellenaCerosIzda(Trim(Str(archivos)), 3) & ".jpg"
                            oGdPictureImaging.SaveAsJPEG(ImageIDs(archivos), DocIdentidad.RutaImagenReverso, 75)

                        End If
                        oGdPictureImaging.ReleaseGdPictureImage(imaganecaraA)
                        oGdPictureImaging.ReleaseGdPictureImage(imagenCaraB)
                    Else
                        ' Single image: it is saved under its own index and released; no back
                        ' handle exists on this path.
                        DocIdentidad.RutaImagenAnverso = strNombreArchivos & "_" & RellenaCerosIzda(Trim(Str(archivos)), 3) & ".jpg"
                        oGdPictureImaging.SaveAsJPEG(imaganecaraA, strNombreArchivos & "_" & RellenaCerosIzda(Trim(Str(archivos)), 3) & ".jpg", 75)
                        oGdPictureImaging.ReleaseGdPictureImage(imaganecaraA)
                    End If
                Else
                    If imagenCaraB > 0 AndAlso archivos > 0 Then
                        oGdPictureImaging.ReleaseGdPictureImage(imaganecaraA)
                        oGdPictureImaging.ReleaseGdPictureImage(imagenCaraB)
                    Else
                        oGdPictureImaging.ReleaseGdPictureImage(imaganecaraA)
                    End If
                End If

                ' Zeroing both handles means the next iteration starts with no back; each new
                ' front is taken from ImageIDs.
                imaganecaraA = 0
                imagenCaraB = 0

                gDocumentosProcesados.Add(DocIdentidad)
                If Not sBackWorker Is Nothing AndAlso sBackWorker.WorkerReportsProgress = True Then
                    ' archivos is the index of the last image used. With 10 images, a pair ending
                    ' at index 4 reports CInt(0.4 * 100) = 40 plus 200, that is 240.
                    porcentaje = CInt((archivos / ImageIDs.Length) * 100)
                    sBackWorker.ReportProgress(porcentaje + 200)
                End If
                RaiseEvent ElementoProcesado(DocIdentidad)
                ' The image after a passport in duplex mode is skipped without being read or
                ' saved.
                If blnBorrarCaratulaPasaportesDuplex Then                       'Pasaporte Duplex. Salta la caratula
                    archivos = archivos + 2
                Else
                    archivos = archivos + 1
                End If

            End While

        Catch ex As Exception
            resultadoGeneral.Codigo = EResultado.General
            resultadoGeneral.Texto = ex.Message
        End Try

        RaiseEvent ProcesoCompletado(resultadoGeneral)
        Return resultadoGeneral
    End Function

    ''' <summary>
    ''' Reads an NIEVerde record. Swapped faces are relabelled NIEVerdeCaraA/NIEVerdeCaraB, the
    ''' paths exchanged and the handles passed as B, A. OcrB is cleared and the Spanish issuer set
    ''' on both paths. No photo or signature is cropped here, whatever glObtenerFoto and
    ''' glObtenerFirma say.
    ''' </summary>
    Private Function TratarNIEVerde(ByRef ResDocIdentidad As obmezaDocumentoIdentidad, ImageIDCaraA As Integer, ImageIDCaraB As Integer) As Resultado
        Dim resultado As New Resultado
        resultado.Codigo = EResultado.Correcto
        If glRehaciendoOCR = False AndAlso CarasAlternadas(ResDocIdentidad.TipoDeDocumentoAnverso, ResDocIdentidad.TipoDeDocumentoReverso) Then
            ResDocIdentidad.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.NIEVerdeCaraA
            ResDocIdentidad.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.NIEVerdeCaraB
            Dim rutaAuxiliar As String = ResDocIdentidad.RutaImagenAnverso
            ResDocIdentidad.RutaImagenAnverso = ResDocIdentidad.RutaImagenReverso
            ResDocIdentidad.RutaImagenReverso = rutaAuxiliar
            ResDocIdentidad.CarasAlternadas = True
            resultado = ObtenerNIEVerde(ResDocIdentidad, ImageIDCaraB, ImageIDCaraA)
        Else
            resultado = ObtenerNIEVerde(ResDocIdentidad, ImageIDCaraA, ImageIDCaraB)
        End If
        ResDocIdentidad.OcrB = Nothing
        ResDocIdentidad.CodigoPaisEmisor = "ESP"
        ResDocIdentidad.NacionEmisora = "ESPAÑA"
        ResDocIdentidad.CodigoPaisEmisorConfianza = 100
        Return resultado
    End Function

#Region "Rutinas de Obmeza"

    ''' <summary>
    ''' Module-level OMR instance declared WithEvents. Inside ProcesarCarpetaAcuseRecibo, the local
    ''' variable of the same name hides it.
    ''' </summary>
    Private WithEvents OMR As New Lorvivex.DigiIdentidad.OMR.Acuses.OMR

    ''' <summary>
    ''' Processes in-memory AcuseRecibo images one by one. Each image becomes its own record typed
    ''' AcuseRecibo, with no pairing or size detection, and is saved as a numbered JPEG and released
    ''' after its event. Exceptions are not caught here: they reach the caller, and
    ''' ProcesoCompletado is not raised.
    ''' </summary>
    Public Function ProcesarMemoriaDesdeEscanerAcuseRecibo(ByVal DocumentosProcesados As List(Of IntnDocumentoIdentidad),
                                                           ByVal ImageIDs() As Integer,
                                                           ByVal RutaSalidaArchivos As String,
                                                           ByVal AcuseDeReciboID As String,
                                                           ByVal backgroundWorker As System.ComponentModel.BackgroundWorker) As Resultado
        Dim imagenId = 0
        Dim resultadoProceso = New Resultado With {.Codigo = EResultado.Correcto}


        RaiseEvent ProcesoIniciado(ImageIDs.Length)
        If Not backgroundWorker Is Nothing AndAlso backgroundWorker.WorkerReportsProgress = True Then
            ' Same opening reports as ProcesarMemoriaDesdeEscaner: 200, then the image count plus
            ' 200.
            backgroundWorker.ReportProgress(200)
            backgroundWorker.ReportProgress(ImageIDs.Length + 200)
        End If


        For i = 0 To ImageIDs.Length - 1
            ' Cancellation returns at once; handles not yet reached are left unreleased and no
            ' completion event is raised.
            If Not IsNothing(backgroundWorker) AndAlso backgroundWorker.CancellationPending = True Then
                Exit Function
            End If
            Dim documento = New obmezaDocumentoIdentidad With {.TipoDeDocumento = obmezaTipoDocumento.AcuseRecibo}
            imagenId = ImageIDs(i)

            ' A new ProcesadorDeAcusesRecibo per image gets the caller's AcuseDeReciboID in the
            ' position where the folder routine passes the detected model Id. The JPEG is written
            ' after processing, at quality 75, as RutaSalidaArchivos_NNN.jpg.
            Dim resultado = (New ProcesadorDeAcusesRecibo).Procesar(documento, imagenId, AcuseDeReciboID)
            documento.RutaImagenAnverso = RutaSalidaArchivos & "_" & RellenaCerosIzda(Trim(Str(i)), 3) & ".jpg"
            oGdPictureImaging.SaveAsJPEG(imagenId, documento.RutaImagenAnverso, 75)

            ' Only failures replace the run result, so the last failing image's Resultado is
            ' returned, and a run with no failure returns Correcto.
            If resultado.Codigo <> EResultado.Correcto Then resultadoProceso = resultado

            DocumentosProcesados.Add(documento)
            If Not backgroundWorker Is Nothing AndAlso backgroundWorker.WorkerReportsProgress = True Then
                ' Reports the image index plus 200, not a percentage. With 5 images the reports
                ' run 200 and 205, then 200 through 204.
                backgroundWorker.ReportProgress(i + 200)
            End If
            RaiseEvent ElementoProcesado(documento)
            oGdPictureImaging.ReleaseGdPictureImage(imagenId)
        Next
        RaiseEvent ProcesoCompletado(resultadoProceso)
        Return resultadoProceso
    End Function

    ''' <summary>
    ''' Reads every image file in a folder as an AcuseRecibo. For each file it detects the form
    ''' model, looks that model up among the OMR models and runs ProcesadorDeAcusesRecibo with its
    ''' Id. Each file yields one record even when loading fails. Progress is a plain percentage
    ''' without offset, and every step is written through SimpleLog.
    ''' </summary>
    Public Function ProcesarCarpetaAcuseRecibo(ByRef gDocumentosProcesados As List(Of IntnDocumentoIdentidad),
                                           Optional ByVal strCarpeta As String = "",
                                           Optional sBackWorker As System.ComponentModel.BackgroundWorker = Nothing) As Resultado

        Dim procesadorDeAusesDeRecibo As New ProcesadorDeAcusesRecibo
        Dim obmezaFiltros As New obmezaFiltrosImagen
        Dim resultadoGeneral As New Resultado With {.Codigo = EResultado.Correcto}

        Try
            If strCarpeta = "" Then
                strCarpeta = Configuracion.Configuracion.RutaCarpetaTemporal
                If strCarpeta = "" Then
                    resultadoGeneral.Codigo = EResultado.ErrorRutas
                    resultadoGeneral.Texto = "Error en la configuración de la carpeta Temporal. Revise Config.xml"
                    Return resultadoGeneral
                End If
            End If

            'Obtenemos los archivos a procesar
            Dim directory As New System.IO.DirectoryInfo(strCarpeta)

            ' Files are gathered pattern by pattern (jpg, jpeg, tif, then png) and are not sorted,
            ' so within each group the order is the one the file system returns.
            Dim archivos = New List(Of System.IO.FileInfo)
            archivos.AddRange(directory.GetFiles("*.jpg"))
            archivos.AddRange(directory.GetFiles("*.jpeg"))
            archivos.AddRange(directory.GetFiles("*.tif"))
            archivos.AddRange(directory.GetFiles("*.png"))

            RaiseEvent ProcesoIniciado(archivos.Count)
            SimpleLog.Log(String.Format("Iniciando el proceso de la carpeta {0}. {1} archivos encontrados", strCarpeta, archivos.Count), False)

            Dim archivosProcesados As Integer = 0

            If Not sBackWorker Is Nothing AndAlso sBackWorker.WorkerReportsProgress = True Then
                ' The first report is the file count itself, before any percentage.
                sBackWorker.ReportProgress(archivos.Count)
            End If

            For Each archivo In archivos
                SimpleLog.Log(String.Format("Iniciando proceso de {0}", archivo.FullName), False)
                If Not sBackWorker Is Nothing AndAlso sBackWorker.CancellationPending = True Then
                    Exit Function
                End If
                Dim DocIdentidad = New obmezaDocumentoIdentidad
                ImagenCaraA = 0
                ImagenCaraB = 0
                'Antes de empezar a procesar Obtenemos los dpl originales de los archivos
                glImagenA_DPIOriginales = 300
                ' The handle goes into the shared ImagenCaraA, and RutaImagenAnverso is filled
                ' before DetectarModelo receives the record.
                ImagenCaraA = oGdPictureImaging.CreateGdPictureImageFromFile(archivo.FullName)
                DocIdentidad.RutaImagenAnverso = archivo.FullName

                Dim detector = New DetectorModeloAcuseRecibo
                Dim selectedModel As String = detector.DetectarModelo(DocIdentidad)

                Dim OMR = New Lorvivex.DigiIdentidad.OMR.Acuses.OMR
                DocIdentidad.TipoDeDocumento = obmezaTipoDocumento.AcuseRecibo
                ' SingleOrDefault gives Nothing when no loaded model has the detected Id, and
                ' throws when more than one has it; a throw ends the whole run through the Catch
                ' below.
                DocIdentidad.ResultadoAcuseRecibo = OMR.LoadModels().SingleOrDefault(Function(f) f.Id = selectedModel)

                ' A failed load is recorded on the record's OMR result instead of stopping the
                ' run; the file still gets a record and an ElementoProcesado event.
                If Not oGdPictureImaging.GetStat() = GdPicture9.GdPictureStatus.OK Then
                    resultadoGeneral.Codigo = EResultado.ErrorImagen
                    resultadoGeneral.Texto = "Error de Imagen. Error en el archivo " & archivo.FullName & vbCr & oGdPictureImaging.GetStat().ToString
                    SimpleLog.Log(resultadoGeneral.Texto, False)
                    DocIdentidad.ResultadoAcuseRecibo.OmrOk = False
                    DocIdentidad.ResultadoAcuseRecibo.LastErrorMessage = resultadoGeneral.Texto
                Else
                    ' Each processed file replaces resultadoGeneral with its own result, so the
                    ' value returned reflects the last file, and an earlier error can be
                    ' overwritten by a later success.
                    resultadoGeneral = procesadorDeAusesDeRecibo.Procesar(DocIdentidad, ImagenCaraA, selectedModel)
                End If

                gDocumentosProcesados.Add(DocIdentidad)
                If Not sBackWorker Is Nothing AndAlso sBackWorker.WorkerReportsProgress = True Then
                    ' Computed before the counter is incremented, so with 4 files the reports are
                    ' 0, 25, 50 and 75, and none reports 100.
                    Dim porcentaje As Integer = CInt((archivosProcesados / archivos.Count) * 100)
                    sBackWorker.ReportProgress(porcentaje)
                End If
                RaiseEvent ElementoProcesado(DocIdentidad)
                ' Only non-zero handles are released. ImagenCaraB stays 0 throughout this routine
                ' because every form is read from one image.
                If Not ImagenCaraA = 0 Then oGdPictureImaging.ReleaseGdPictureImage(ImagenCaraA)
                If Not ImagenCaraB = 0 Then oGdPictureImaging.ReleaseGdPictureImage(ImagenCaraB)
                SimpleLog.Log(String.Format("Terminado proceso de {0}", archivo.FullName), False)
                archivosProcesados += 1
            Next

        Catch ex As Exception
            ' Exception message and full text are both logged before ProcesoCompletado reports the
            ' failure.
            resultadoGeneral.Codigo = EResultado.General
            resultadoGeneral.Texto = ex.Message
            SimpleLog.Log(ex.Message, False)
            SimpleLog.Log(ex.ToString, False)
        End Try

        RaiseEvent ProcesoCompletado(resultadoGeneral)

        Return resultadoGeneral
    End Function

#End Region

End Module
