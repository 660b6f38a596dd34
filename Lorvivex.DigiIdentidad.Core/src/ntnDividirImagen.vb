' Splits scanned sheets into separate document images, rotates saved scans, and applies clean-up
' that depends on the scanner, all through the shared oGdPictureImaging instance and integer image
' ids. ntnDividirImagen asks ntnRecortarImagen for the document zones on side A, and on side B
' when there is one. It then crops both sides and interleaves the crops so each front is followed
' by its back. ntnRotarImagen turns an image 180 degrees and writes it back to disk.
' ntnFiltrosImagen deskews, crops and rescales according to the configured scanner name and the
' global quality setting, or sets the resolution to 300 dpi.
Imports GdPicture9

''' <summary>
''' An _ImageId_B of 0 means the sheet is single-sided. ArrayImagenes is both the seed handed to the
''' cropper and the output list of crop ids.
''' </summary>
Friend Class ntnDividirImagen
    Friend _ImageId_A As Integer = 0
    Friend _ImageId_B As Integer = 0
    Private intLeft As Integer = 0
    Private intTop As Integer = 0
    Private intWidth As Integer = 0
    Private intHeight As Integer = 0
    Private dAnchoCentimetros As Double = 0
    Private dAltoCentimetros As Double = 0

    ''' <summary>
    ''' This flag is set to True only when passport-sized zones are cropped from side A alone.
    ''' Nothing in this class sets it back to False, so it stays True across later calls on the same
    ''' instance.
    ''' </summary>
    Friend RecortadoSoloUnPasaporte As Boolean = False
    Friend DistinguirUnSoloPasaporte As Boolean = False
    Public ArrayImagenes() As Integer

    ''' <summary>
    ''' Both ids are checked first, with B checked only when it is positive. If side A's zones
    ''' cannot be read, the method fails with ErrorImagen. When ValidarZonasExtraidas rejects A's
    ''' zones, the method returns success and leaves ArrayImagenes as it was.
    ''' </summary>
    Public Function ObtenerArrayImagenes_DividirArchivo() As Resultado
        Dim resultado As Resultado
        resultado = VerificarImageID(_ImageId_A)
        If resultado.Codigo <> EResultado.Correcto Then
            SimpleLog.Log(resultado.Texto, True)

            Return resultado
        End If

        If _ImageId_B > 0 Then
            resultado = VerificarImageID(_ImageId_B)
            If resultado.Codigo <> EResultado.Correcto Then
                SimpleLog.Log(resultado.Texto, True)

                Return resultado
            End If
        End If

        resultado = New Resultado
        resultado.Codigo = EResultado.Correcto

        Dim ArrayImagenesTemporal() As Integer = Nothing
        Dim ArrayImagenesSiguienteImagen() As Integer = Nothing

        Dim oFiltros As New ntnFiltrosImagen
        Dim oRC As New ntnRecortarImagen
        Try

            oRC._ImageId = _ImageId_A
            ' The cropper is seeded with the current array, so when the single-side branch below
            ' skips cropping, ArrayImagenes is read back unchanged.
            oRC.ArrayImagenes = ArrayImagenes
            Dim imageRestuls As List(Of Lorvivex.ImageUtilities.Interfaces.DataItems.ILayoutItem) = Nothing
            resultado = oRC.RecortarMultiDocumento_ObtenerInfoImagen(imageRestuls)
            If resultado.Codigo <> EResultado.Correcto Then
                Return New Resultado With {
                        .Codigo = EResultado.ErrorImagen,
                        .Texto = "NO se han podido encontrar las esquinas de las imágenes"
                }
            End If

            Dim bEsUnaImagenMultiDocumento As Boolean = oRC.ValidarZonasExtraidas(imageRestuls)
            ' In single-side mode only side A is cropped, and only when its zones validate.
            If ModProcesarDocumentos.ProcesarUnaSolaCara Then

                If bEsUnaImagenMultiDocumento Then 'aqui ya tenemso el recorte multidocumento
                    resultado = oRC.RecortarMultiDocumentoConEsquinas(imageRestuls)
                End If
                ArrayImagenes = oRC.ArrayImagenes
                Return resultado
            End If

            ' With passport detection on, side A alone is cropped when every zone is roughly
            ' passport-sized, and side B is ignored.
            If Me.DistinguirUnSoloPasaporte Then

                If bEsUnaImagenMultiDocumento Then
                    If oRC.SonTodasZonaMasoMenosPasaporte(imageRestuls) Then
                        Me.RecortadoSoloUnPasaporte = True

                        resultado = oRC.RecortarMultiDocumentoConEsquinas(imageRestuls)
                        ArrayImagenes = oRC.ArrayImagenes
                        Return resultado
                    End If
                End If
            End If

            ' Side B is processed only when side A validated. B's zones must also validate and
            ' must match A's zone count, and any mismatch fails with ErrorImagen.
            If _ImageId_B > 0 AndAlso bEsUnaImagenMultiDocumento <> False Then

                oRC._ImageId = _ImageId_B
                oRC.ArrayImagenes = Nothing
                Dim imageRestulsSig As New List(Of Lorvivex.ImageUtilities.Interfaces.DataItems.ILayoutItem)
                resultado = oRC.RecortarMultiDocumento_ObtenerInfoImagen(imageRestulsSig)

                If resultado.Codigo <> EResultado.Correcto Then
                    Return New Resultado With {
                            .Codigo = EResultado.ErrorImagen,
                            .Texto = "NO se han podido encontrar las esquinas de las imágenes"
                            }
                End If
                bEsUnaImagenMultiDocumento = oRC.ValidarZonasExtraidas(imageRestulsSig)

                If bEsUnaImagenMultiDocumento = False OrElse imageRestuls.Count <> imageRestulsSig.Count Then
                    Return New Resultado With {
                            .Codigo = EResultado.ErrorImagen,
                            .Texto = "NO se han podido encontrar las esquinas de las imágenes"
                            }
                End If

                ' A is cropped before B. B is attempted only when A's crop succeeded and produced
                ' ids, and a failed B crop returns its result with ArrayImagenes untouched.
                oRC._ImageId = _ImageId_A
                oRC.ArrayImagenes = Nothing
                resultado = oRC.RecortarMultiDocumentoConEsquinas(imageRestuls)
                If resultado.Codigo = EResultado.Correcto Then
                    If oRC.ArrayImagenes IsNot Nothing Then

                        ArrayImagenesTemporal = oRC.ArrayImagenes

                        oRC._ImageId = _ImageId_B
                        oRC.ArrayImagenes = Nothing
                        resultado = oRC.RecortarMultiDocumentoConEsquinas(imageRestulsSig)
                        If resultado.Codigo = EResultado.Correcto Then

                            If oRC.ArrayImagenes IsNot Nothing Then

                                ArrayImagenesSiguienteImagen = oRC.ArrayImagenes
                                ' An upper bound of ubA + ubB + 1 leaves room for every crop from
                                ' both sides. A's crops go to the even slots, since i + 1 * i
                                ' equals 2i, and B's crops go to the odd slots. With two crops per
                                ' side, the upper bound is 3 and A0, B0, A1, B1 land in slots 0 to
                                ' 3.
                                ReDim ArrayImagenes((ArrayImagenesTemporal.GetUpperBound(0)) + (ArrayImagenesSiguienteImagen.GetUpperBound(0) + 1))
                                For i = 0 To ArrayImagenesTemporal.GetUpperBound(0)
                                    ArrayImagenes(i + 1 * i) = ArrayImagenesTemporal(i)
                                Next
                                For i = 0 To ArrayImagenesSiguienteImagen.GetUpperBound(0)
                                    ArrayImagenes(i + 1 * i + 1) = ArrayImagenesSiguienteImagen(i)
                                Next

                            End If
                        End If
                    End If
                End If
            ElseIf bEsUnaImagenMultiDocumento Then
                ' With side A only, a single zone or a set of passport-like zones is cropped.
                ' Otherwise the result of the zone search is returned without cropping.
                If imageRestuls.Count = 1 Then
                    resultado = oRC.RecortarMultiDocumentoConEsquinas(imageRestuls)
                    ArrayImagenes = oRC.ArrayImagenes
                ElseIf oRC.SonTodasZonaMasoMenosPasaporte(imageRestuls) Then
                    resultado = oRC.RecortarMultiDocumentoConEsquinas(imageRestuls)
                    ArrayImagenes = oRC.ArrayImagenes
                End If
                Return resultado
            End If

        Catch ex As Exception
            ' Any exception becomes a General result that carries its message, and ArrayImagenes
            ' keeps whatever was assigned before the failure.
            resultado.Codigo = EResultado.General
            resultado.Texto = ex.Message
        End Try


        Return resultado

    End Function
    ''' <summary>
    ''' Crops by border colour with RecortarCropBorderColor instead of zone detection. A failed or
    ''' empty crop of side A exits the Try early and returns that result, leaving ArrayImagenes
    ''' unchanged. With side B, the two crop lists are interleaved into even and odd slots as in
    ''' ObtenerArrayImagenes_DividirArchivo.
    ''' </summary>
    Public Function ObtenerArrayImagenes_DividirArchivo_Anterior() As Resultado
        Dim resultado As New Resultado
        resultado.Codigo = EResultado.Correcto

        Dim ArrayImagenesTemporal() As Integer = Nothing
        Dim ArrayImagenesSiguienteImagen() As Integer = Nothing

        Dim oFiltros As New ntnFiltrosImagen
        Dim oRC As New ntnRecortarImagen
        Try

            oRC._ImageId = _ImageId_A
            oRC.ArrayImagenes = ArrayImagenes
            resultado = oRC.RecortarCropBorderColor()
            If resultado.Codigo <> EResultado.Correcto Then
                Exit Try
            End If

            If oRC.ArrayImagenes Is Nothing Then
                Exit Try
            End If
            If _ImageId_B > 0 Then

                ArrayImagenesTemporal = oRC.ArrayImagenes

                oRC._ImageId = _ImageId_B
                oRC.ArrayImagenes = Nothing
                resultado = oRC.RecortarCropBorderColor()
                If resultado.Codigo <> EResultado.Correcto Then
                    Return resultado
                End If

                If oRC.ArrayImagenes Is Nothing Then
                    Return resultado
                End If

                ArrayImagenesSiguienteImagen = oRC.ArrayImagenes
                ReDim ArrayImagenes(ArrayImagenesTemporal.GetUpperBound(0) + ArrayImagenesSiguienteImagen.GetUpperBound(0) + 1)
                For i = 0 To ArrayImagenesTemporal.GetUpperBound(0)
                    ArrayImagenes(i + 1 * i) = ArrayImagenesTemporal(i)
                Next
                For i = 0 To ArrayImagenesSiguienteImagen.GetUpperBound(0)
                    ArrayImagenes(i + 1 * i + 1) = ArrayImagenesSiguienteImagen(i)
                Next

            Else
                ArrayImagenes = oRC.ArrayImagenes
            End If
        Catch ex As Exception
            resultado.Codigo = EResultado.General
            resultado.Texto = ex.Message
        End Try


        Return resultado

    End Function

    ''' <summary>
    ''' When there is no side B or A's zones are rejected, ArrayImagenes becomes just _ImageId_A. In
    ''' single-side mode the method crops with RecortarMultiDocumento(10), falls back the same way
    ''' on failure, and still returns that call's result.
    ''' </summary>
    Public Function ObtenerArrayImagenes_DividirArchivo_NewRicardo() As Resultado
        Dim resultado As New Resultado
        resultado.Codigo = EResultado.Correcto

        Dim ArrayImagenesTemporal() As Integer = Nothing
        Dim ArrayImagenesSiguienteImagen() As Integer = Nothing
        Dim oFiltros As New ntnFiltrosImagen
        Dim oRC As New ntnRecortarImagen
        Try

            oRC._ImageId = _ImageId_A
            oRC.ArrayImagenes = ArrayImagenes
            If ProcesarUnaSolaCara = True Then
                resultado = oRC.RecortarMultiDocumento(10)
                If resultado.Codigo <> EResultado.Correcto OrElse oRC.ArrayImagenes Is Nothing Then
                    ReDim ArrayImagenes(0)
                    ArrayImagenes(0) = _ImageId_A
                Else
                    ArrayImagenes = oRC.ArrayImagenes
                End If
                Return resultado
            Else

                Dim imageRestuls As List(Of Lorvivex.ImageUtilities.Interfaces.DataItems.ILayoutItem) = Nothing
                resultado = oRC.RecortarMultiDocumento_ObtenerInfoImagen(imageRestuls)
                If resultado.Codigo <> EResultado.Correcto Then
                    Return New Resultado With {
                            .Codigo = EResultado.ErrorImagen,
                            .Texto = "NO se han podido encontrar las esquinas de las imágenes"
                    }
                End If

                Dim imageRestulsSig As New List(Of Lorvivex.ImageUtilities.Interfaces.DataItems.ILayoutItem)
                Dim bEsUnaImagenMultiDocumento As Boolean = oRC.ValidarZonasExtraidas(imageRestuls)

                If _ImageId_B > 0 AndAlso bEsUnaImagenMultiDocumento Then
                    ' As in ObtenerArrayImagenes_DividirArchivo, B's zones are validated and must
                    ' pair one to one with A's before either side is cropped.
                    oRC._ImageId = _ImageId_B
                    oRC.ArrayImagenes = Nothing
                    resultado = oRC.RecortarMultiDocumento_ObtenerInfoImagen(imageRestulsSig)
                    If resultado.Codigo <> EResultado.Correcto OrElse Not oRC.ValidarZonasExtraidas(imageRestulsSig) OrElse imageRestuls.Count <> imageRestulsSig.Count Then
                        Return New Resultado With {
                                .Codigo = EResultado.ErrorImagen,
                                .Texto = "NO se han podido encontrar las esquinas de las imágenes"
                        }
                    End If

                    ' Side A's crop must succeed and produce ids before side B is cropped.
                    ' Otherwise A's result is returned and ArrayImagenes keeps its previous value.
                    oRC._ImageId = _ImageId_A
                    resultado = oRC.RecortarMultiDocumentoConEsquinas(imageRestuls)
                    ArrayImagenesTemporal = oRC.ArrayImagenes
                    If resultado.Codigo <> EResultado.Correcto OrElse ArrayImagenesTemporal Is Nothing Then
                        Return resultado
                    End If

                    oRC._ImageId = _ImageId_B
                    oRC.ArrayImagenes = Nothing
                    resultado = oRC.RecortarMultiDocumentoConEsquinas(imageRestulsSig)
                    If resultado.Codigo <> EResultado.Correcto Then
                        Return resultado
                    End If

                    If oRC.ArrayImagenes Is Nothing Then
                        Return resultado
                    End If

                    ArrayImagenesSiguienteImagen = oRC.ArrayImagenes
                    ReDim ArrayImagenes(ArrayImagenesTemporal.GetUpperBound(0) + ArrayImagenesSiguienteImagen.GetUpperBound(0) + 1)
                    For i = 0 To ArrayImagenesTemporal.GetUpperBound(0)
                        ArrayImagenes(i + 1 * i) = ArrayImagenesTemporal(i)
                    Next
                    For i = 0 To ArrayImagenesSiguienteImagen.GetUpperBound(0)
                        ArrayImagenes(i + 1 * i + 1) = ArrayImagenesSiguienteImagen(i)
                    Next
                Else
                    ' Side A is passed on whole as the only image.
                    ReDim ArrayImagenes(0)
                    ArrayImagenes(0) = _ImageId_A
                End If
            End If
        Catch ex As Exception
            resultado.Codigo = EResultado.General
            resultado.Texto = ex.Message
        End Try
        Return resultado

    End Function

    ''' <summary>
    ''' Releases every id held in ArrayImagenes from the imaging instance. When the array is
    ''' Nothing, the resulting exception is swallowed and nothing is released.
    ''' </summary>
    Private Sub LiberarImagenes()

        Try

            For i = 0 To ArrayImagenes.GetUpperBound(0)
                oGdPictureImaging.ReleaseGdPictureImage(ArrayImagenes(i))
            Next

        Catch ex As Exception
        End Try

    End Sub

End Class
''' <summary>
''' Holds one image id and the path it is saved to. Rotar180Grados can replace both, so callers need
''' to read _ImageId and sRutaCompleta back afterwards.
''' </summary>
Friend Class ntnRotarImagen

    Public Property _ImageId As Integer
    Public sRutaCompleta As String

    Public Sub New(ByVal pRutaCompelta As String)
        sRutaCompleta = pRutaCompelta
    End Sub

    Public Function Rotar180Grados() As Resultado

        Dim resultado As New Resultado
        resultado.Codigo = EResultado.Correcto

        ' sNombreArchivo holds the extension with its dot, such as ".JPG". It chooses the save
        ' format and is used to rebuild the fallback name.
        Dim sNombreArchivo As String = System.IO.Path.GetExtension(sRutaCompleta)
        ' The rotation is applied in memory to the caller's image id before any save is attempted,
        ' so the image stays rotated even if both saves fail.
        oGdPictureImaging.Rotate(Me._ImageId, System.Drawing.RotateFlipType.Rotate180FlipNone)
        ' The ".jpg" and ".jpeg" extensions, in any letter case, are saved as JPEG. Every other
        ' extension is saved as TIFF.
        If String.Equals(sNombreArchivo, ".jpg", System.StringComparison.OrdinalIgnoreCase) OrElse String.Equals(sNombreArchivo, ".jpeg", System.StringComparison.OrdinalIgnoreCase) Then
            oGdPictureImaging.SaveAsJPEG(Me._ImageId, sRutaCompleta, 100)
            ' If overwriting the original fails, the image is written next to it with "_rotada"
            ' before the extension, so scan.JPG becomes scan_rotada.JPG. The old id is then
            ' released and replaced by one loaded from the new file.
            If oGdPictureImaging.GetStat() <> GdPicture9.GdPictureStatus.OK Then
                Dim sNombreArchivoSalida As String = sRutaCompleta.Substring(0, sRutaCompleta.Length - sNombreArchivo.Length) & "_rotada" & sNombreArchivo
                oGdPictureImaging.SaveAsJPEG(Me._ImageId, sNombreArchivoSalida, 100)
                If oGdPictureImaging.GetStat() <> GdPicture9.GdPictureStatus.OK Then
                    resultado.Codigo = EResultado.ErrorImagen
                    resultado.Texto = oGdPictureImaging.GetStat().ToString() & ". No se ha podido Rotar la Imagen"
                    Return resultado
                Else
                    oGdPictureImaging.ReleaseGdPictureImage(Me._ImageId)
                    Me._ImageId = oGdPictureImaging.CreateGdPictureImageFromFile(sNombreArchivoSalida)
                    Me.sRutaCompleta = sNombreArchivoSalida
                    resultado.Codigo = EResultado.Correcto
                End If
            End If
        Else
            oGdPictureImaging.SaveAsTIFF(Me._ImageId, sRutaCompleta, 1)
            If oGdPictureImaging.GetStat() <> GdPicture9.GdPictureStatus.OK Then
                ' The fallback name replaces ".tif" with "_rotada.tif", so scan.tif becomes
                ' scan_rotada.tif.
                Dim sNombreArchivoSalida As String = sRutaCompleta.Replace(".tif", "_rotada.tif")
                oGdPictureImaging.SaveAsTIFF(Me._ImageId, sNombreArchivoSalida, 1)
                If oGdPictureImaging.GetStat() <> GdPicture9.GdPictureStatus.OK Then
                    resultado.Codigo = EResultado.ErrorImagen
                    resultado.Texto = oGdPictureImaging.GetStat().ToString() & ". No se ha podido Rotar la Imagen"
                    Return resultado
                Else
                    oGdPictureImaging.ReleaseGdPictureImage(Me._ImageId)
                    Me._ImageId = oGdPictureImaging.CreateGdPictureImageFromFile(sNombreArchivoSalida)
                    Me.sRutaCompleta = sNombreArchivoSalida
                    resultado.Codigo = EResultado.Correcto
                End If
            End If
        End If
        Return resultado


    End Function

End Class
''' <summary>
''' One ntnRecortarImagen is reused by every call, so its _ImageId, CaraB and ArrayImagenes carry
''' over between calls on the same instance.
''' </summary>
Friend Class ntnFiltrosImagen

    Public bRecortarTamaño As Boolean = False
    Public bEnderezar As Boolean = False
    Private ntnRecortar As New ntnRecortarImagen
    Dim sNombreEscaner As String = ""
    ''' <summary>
    ''' Crop ids collect here. The array is handed to the cropper and read back after each
    ''' successful colour crop.
    ''' </summary>
    Public ArrayImagenesRes() As Integer

    ''' <summary>
    ''' The scanner name is read once, when the instance is created.
    ''' </summary>
    Public Sub New()
        sNombreEscaner = Configuracion.Configuracion.GetEscanerNombre()
    End Sub
    ''' <summary>
    ''' Applies deskew and colour-border cropping when they are switched on, then runs
    ''' scanner-specific steps chosen by a case-insensitive substring match on the scanner name.
    ''' ImageId is ByRef and is replaced by the cropper's id after a successful colour crop.
    ''' Exceptions come back as a General result with the message.
    ''' </summary>
    Public Function MejorarImagenArray(ByRef ImageId As Integer, Optional ByVal pEsCaraB As Boolean = False) As Resultado

        Dim resultado As New Resultado
        resultado.Codigo = EResultado.Correcto

        Try
            If bEnderezar Then
                oGdPictureImaging.AutoDeskew(ImageId)
            End If

            If bRecortarTamaño Then
                ntnRecortar._ImageId = ImageId
                ntnRecortar.CaraB = pEsCaraB
                ntnRecortar.ArrayImagenes = ArrayImagenesRes
                resultado = ntnRecortar.RecortarCropBorderColor()
                If resultado.Codigo = EResultado.Correcto Then
                    ArrayImagenesRes = ntnRecortar.ArrayImagenes
                    ImageId = ntnRecortar._ImageId
                End If
            End If
            ' After RecortarCropBorderNegro the id is not read back and the result is ignored, so
            ' only changes made to the same image id reach the caller. Images under 300 horizontal
            ' dpi are then passed to Scale with 150 and bicubic interpolation.
            If sNombreEscaner.ToUpper().IndexOf("DSMOBILE 700") >= 0 Then
                ntnRecortar._ImageId = ImageId

                ntnRecortar.RecortarCropBorderNegro(False, True)
                If oGdPictureImaging.GetHorizontalResolution(ImageId) < 300 Then
                    oGdPictureImaging.Scale(ImageId, 150, System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic)
                End If
            ElseIf sNombreEscaner.ToUpper().IndexOf("BROTHER DS-720") >= 0 Then
                ' The Brother steps run only when glObtenerVariosDocumentosCalidad is above 48.
                If glObtenerVariosDocumentosCalidad > 48 Then
                    ntnRecortar._ImageId = ImageId

                    ntnRecortar.RecortarCropBorderNegro(False, False)
                    If oGdPictureImaging.GetHorizontalResolution(ImageId) < 300 Then
                        oGdPictureImaging.Scale(ImageId, 150, System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic)
                    End If
                End If

            End If
        Catch ex As Exception
            resultado.Codigo = EResultado.General
            resultado.Texto = ex.Message
        End Try

        Return resultado

    End Function
    ''' <summary>
    ''' Runs the same pipeline as MejorarImagenArray, but swallows errors and returns nothing.
    ''' Colour cropping is skipped when the scanner name contains SCEYE.
    ''' </summary>
    Public Sub MejorarImagen(ByRef ImageId As Integer, Optional ByVal pEsCaraB As Boolean = False)
        Dim resultado As New Resultado
        resultado.Codigo = EResultado.Correcto
        Try

            If bEnderezar Then
                oGdPictureImaging.AutoDeskew(ImageId)
            End If

            If bRecortarTamaño Then
                If sNombreEscaner.ToUpper().IndexOf("SCEYE") >= 0 Then
                    'no se ejecuta el metodo para recortar la imagen cuando el escanner es el sceye
                Else
                    ntnRecortar._ImageId = ImageId

                    ntnRecortar.ArrayImagenes = ArrayImagenesRes
                    ntnRecortar.CaraB = pEsCaraB
                    If ntnRecortar.RecortarCropBorderColor().Codigo = EResultado.Correcto Then
                        ArrayImagenesRes = ntnRecortar.ArrayImagenes
                        ImageId = ntnRecortar._ImageId
                    End If

                End If


            End If
            ' AVA5 scanners are split by quality. A value of exactly 48 takes this path, a value
            ' above 48 takes the Brother path, and a value below 48 takes neither.
            If sNombreEscaner.ToUpper().IndexOf("DSMOBILE 700") >= 0 OrElse _
               (sNombreEscaner.ToUpper().IndexOf("AVA5") >= 0 AndAlso glObtenerVariosDocumentosCalidad = 48) Then
                ntnRecortar._ImageId = ImageId

                ntnRecortar.RecortarCropBorderNegro(False, True)
                If oGdPictureImaging.GetHorizontalResolution(ImageId) < 300 Then
                    oGdPictureImaging.Scale(ImageId, 150, System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic)
                End If
            ElseIf sNombreEscaner.ToUpper().IndexOf("BROTHER DS-720") >= 0 OrElse _
                  (sNombreEscaner.ToUpper().IndexOf("AVA5") >= 0) Then
                If glObtenerVariosDocumentosCalidad > 48 Then
                    ntnRecortar._ImageId = ImageId

                    ntnRecortar.RecortarCropBorderNegro(False, False)
                    If oGdPictureImaging.GetHorizontalResolution(ImageId) < 300 Then
                        oGdPictureImaging.Scale(ImageId, 150, System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The original horizontal resolution is stored in glImagenA_DPIOriginales before anything
    ''' changes, so later readers see the scanner's value. Only the horizontal resolution chooses
    ''' the case.
    ''' </summary>
    Public Sub Ajustar_300Dpi(ByVal ImageId As Integer)
        ModProcesarDocumentos.glImagenA_DPIOriginales = oGdPictureImaging.GetHorizontalResolution(ImageId)
        ' The first matching Case wins. For 150 dpi, or any value other than 120, 200 or 300, only
        ' the resolution tags are set to 300 and the pixels stay as they are. Exactly 120 is
        ' scaled with 200 and then tagged 300. Exactly 200 is scaled with 150 and keeps its tags,
        ' and 300 is left unchanged.
        Select Case ModProcesarDocumentos.glImagenA_DPIOriginales
            Case Is < 120
                oGdPictureImaging.SetHorizontalResolution(ImageId, 300)
                oGdPictureImaging.SetVerticalResolution(ImageId, 300)
            Case 120
                oGdPictureImaging.Scale(ImageId, 200, System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic)
                oGdPictureImaging.SetHorizontalResolution(ImageId, 300)
                oGdPictureImaging.SetVerticalResolution(ImageId, 300)
            Case Is < 200
                oGdPictureImaging.SetHorizontalResolution(ImageId, 300)
                oGdPictureImaging.SetVerticalResolution(ImageId, 300)
            Case 200
                oGdPictureImaging.Scale(ImageId, 150, System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic)
            Case 300
            Case Else
                oGdPictureImaging.SetHorizontalResolution(ImageId, 300)
                oGdPictureImaging.SetVerticalResolution(ImageId, 300)
        End Select

    End Sub


End Class
