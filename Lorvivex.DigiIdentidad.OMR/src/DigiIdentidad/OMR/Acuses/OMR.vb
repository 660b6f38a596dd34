Imports System.IO
Imports GdPicture9

Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Imports AForge.Imaging
Imports AForge.Imaging.Filters
Imports AForge.Imaging.Blob
Imports AForge
Imports AForge.Math.Geometry
Imports System.Linq
Imports System.Drawing

Namespace DigiIdentidad.OMR.Acuses
Public Class OMR
    ''' <summary>
    ''' Default folder under the user's roaming application data. The constructors and DataDirectory
    ''' can replace it. GetModelsFilePath and SaveModels derive every file path from it, so changing
    ''' it moves where models are read and written.
    ''' </summary>
    Protected _dataDirPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Lorvivex\DigiIdentidad\AcuseRecibo")
    ''' <summary>
    ''' Every image operation goes through this shared GdPicture object: loading, size and
    ''' resolution queries, ROI setting and 1D barcode scanning. DoOMR(id, ...) throws when it is
    ''' Nothing, so callers must assign it through a constructor or the GdPictureImaging property
    ''' first.
    ''' </summary>
    Protected _gdPictureImaging As GdPicture9.GdPictureImaging
    ''' <summary>
    ''' Shared between the detection steps: each step that fails stores its Spanish message here and
    ''' returns False. The public DoOMR overloads then copy it into modelo.LastErrorMessage. The
    ''' final DoOMR clears it at the start, and _DoOMR clears it again on success.
    ''' </summary>
    Protected _lastErrorMessage As String = String.Empty

    ''' <summary>
    ''' Supplies the black/white outline and segment tests (CheckRectanguloNegro,
    ''' CheckRectanguloBlanco-style segment checks) that act as the yes/no test in every box and
    ''' barcode-edge search below.
    ''' </summary>
    Protected _shapesHelper As New ShapesHelper
    ''' <summary>
    ''' Used only by RecalcularFullness to get the raster points of the ellipse in which painted
    ''' pixels are counted.
    ''' </summary>
    Protected _utlRaster As New UtlRaster

    ''' <summary>
    ''' Builds the built-in model list used by LoadModels() when no XML file exists. Seven models
    ''' are added in a fixed order. The Talavera model itself is not added. Only a copy with its Id
    ''' and Name suffixed is added, while General8, CiudadReal8, Torrelodones and Vigo are defined
    ''' below but not placed in this list.
    ''' </summary>
    Public Function GetKnowModels() As List(Of AcuseRecibo)

        Dim KnownModels As New List(Of AcuseRecibo)

        KnownModels.Add(GetKnowModels_General)
        Dim talaveraI As AcuseRecibo = Me.GetKnowModels_Talavera
        ' The reflection clone is the object that gets renamed and added. talaveraI only serves as
        ' the template whose Id and Name are read for the suffixes.
        Dim talaveraII As AcuseRecibo = CloneUtility(Of AcuseRecibo).CloneUsingReflection(talaveraI)
        ' The resulting Id "TalaveraI" matches a key in KnownLogos, so this model gets the
        ' Talavera logo instead of DefaultLogo.
        talaveraII.Id = talaveraI.Id & "I"
        talaveraII.Name = talaveraI.Name & " I"
        KnownModels.Add(talaveraII)

        KnownModels.Add(Me.GetKnowModels_TalaveraApremio)
        KnownModels.Add(Me.GetKnowModels_Valteria8x8)
        KnownModels.Add(Me.GetKnowModels_Valteria7x9)
        KnownModels.Add(Me.GetKnowModels_Cuenca)
        KnownModels.Add(Me.GetKnowModels_Catastro)

        Return KnownModels

    End Function


    ''' <summary>
    ''' Nine boxes per column, with boxes accepted between 2.5 and 5.1 mm on both axes. At 300 dpi
    ''' that is roughly 30 to 60 px, after the conversions in _DoOMR_CasillasEnColumnas. The barcode
    ''' area is given relative to the first left box.
    ''' </summary>
    Protected Function GetKnowModels_General() As AcuseRecibo

        Dim acuseReciboGeneral As New AcuseRecibo
        acuseReciboGeneral.Name = "General"
        acuseReciboGeneral.Id = "General"
        acuseReciboGeneral.RequiereRealzadoAdicional = False
        ' Tolerances and size limits are converted to pixels in _DoOMR_CasillasEnColumnas. The
        ' size limits reject blobs in ObtenerColumnas. The thresholds drive CalcularMarcados: a
        ' fill ratio under 0.12 is unmarked, under 0.15 is doubtful, and anything from 0.15 up is
        ' marked.
        With acuseReciboGeneral.Casillas
            .NumCasillasColumnaIzqda = 9
            .NumCasillasColumnaDcha = 9

            .ToleranciaAlineacionVertical_mm = 0.75
            .ToleranciaAlineacionHorizontal_mm = 0.75

            .AnchuraMinimaCasilla_mm = 2.5
            .AnchuraMaximaCasilla_mm = 5.1
            .AlturaMinimaCasilla_mm = 2.5
            .AlturaMaximaCasilla_mm = 5.1

            .Umbral_Dudosos = 0.12
            .Umbral_Marcados = 0.15

            ' Each Fila pairs a left-column and a right-column box type. FillCasillasFromBlobs
            ' matches the rows in this order, top to bottom, against the detected boxes sorted by
            ' Top. Rows 3 and 7 give the two columns different types, and every other row repeats
            ' the same type.
            .Filas.Add(New Fila(1, CasillaTypeEnum.EntregadoDomicilio, CasillaTypeEnum.EntregadoDomicilio, acuseReciboGeneral))
            .Filas.Add(New Fila(2, CasillaTypeEnum.DireccionIncorrecta, CasillaTypeEnum.DireccionIncorrecta, acuseReciboGeneral))
            .Filas.Add(New Fila(3, CasillaTypeEnum.AusenteReparto1, CasillaTypeEnum.AusenteReparto2, acuseReciboGeneral))
            .Filas.Add(New Fila(4, CasillaTypeEnum.Desconocido, CasillaTypeEnum.Desconocido, acuseReciboGeneral))
            .Filas.Add(New Fila(5, CasillaTypeEnum.Fallecido, CasillaTypeEnum.Fallecido, acuseReciboGeneral))
            .Filas.Add(New Fila(6, CasillaTypeEnum.Rehusado, CasillaTypeEnum.Rehusado, acuseReciboGeneral))
            .Filas.Add(New Fila(7, CasillaTypeEnum.NoSeHaceCargo1, CasillaTypeEnum.NoSeHaceCargo2, acuseReciboGeneral))
            .Filas.Add(New Fila(8, CasillaTypeEnum.EntregadoEnLista, CasillaTypeEnum.EntregadoEnLista, acuseReciboGeneral))
            .Filas.Add(New Fila(9, CasillaTypeEnum.NoEntregadoEnLista, CasillaTypeEnum.NoEntregadoEnLista, acuseReciboGeneral))
        End With

        With acuseReciboGeneral.CodigoBarras
            .TiposEsperados.Clear()
            ' ChechBarCodeInRectangle ORs these enum values into one scan mask for GdPicture. An
            ' empty list makes both CalculateBarCodeInitialRectangle and _DoOMR_BarCode return
            ' True without searching for any barcode.
            .TiposEsperados.AddRange(New Barcode1DReaderType() {Barcode1DReaderType.Barcode1DReaderCode128, Barcode1DReaderType.Barcode1DReaderUPCA})
            ' CalculateBarCodeInitialRectangle adds these offsets to the left and top of the first
            ' left box. At 300 dpi, -30 mm is about -354 px and 30 mm about 354 px, and the 110 x
            ' 40 mm area becomes about 1299 x 472 px.
            .Localizacion = New LocalizacionOffsetCasilla With {.DesplazamientoHorizontalCodigoBarras_mm = -30, _
                                                                 .DesplazamientoVerticalCodigoBarras_mm = 30, _
                                                                 .AnchuraCodigoBarras_mm = 110, _
                                                                 .AlturaCodigoBarras_mm = 40}
        End With

        Return acuseReciboGeneral

    End Function


    ''' <summary>
    ''' Seven rows per column, with rows 8 and 9 replaced by two loose boxes found by millimetre
    ''' offsets from the first left box. The barcode area lies above the boxes, hence the negative
    ''' vertical offset.
    ''' </summary>
    Protected Function GetKnowModels_Catastro() As AcuseRecibo

        Dim acuseReciboCatastro As New AcuseRecibo
        acuseReciboCatastro.Name = "Catastro"
        acuseReciboCatastro.Id = "Catastro"
        acuseReciboCatastro.RequiereRealzadoAdicional = False
        With acuseReciboCatastro.Casillas
            .NumCasillasColumnaIzqda = 7
            .NumCasillasColumnaDcha = 7

            .ToleranciaAlineacionVertical_mm = 0.75
            .ToleranciaAlineacionHorizontal_mm = 0.75

            .AnchuraMinimaCasilla_mm = 2.5
            .AnchuraMaximaCasilla_mm = 5.1
            .AlturaMinimaCasilla_mm = 2.5
            .AlturaMaximaCasilla_mm = 5.1

            .Umbral_Dudosos = 0.12
            .Umbral_Marcados = 0.15

            .Filas.Add(New Fila(1, CasillaTypeEnum.EntregadoDomicilio, CasillaTypeEnum.EntregadoDomicilio, acuseReciboCatastro))
            .Filas.Add(New Fila(2, CasillaTypeEnum.DireccionIncorrecta, CasillaTypeEnum.DireccionIncorrecta, acuseReciboCatastro))
            .Filas.Add(New Fila(3, CasillaTypeEnum.AusenteReparto1, CasillaTypeEnum.AusenteReparto2, acuseReciboCatastro))
            .Filas.Add(New Fila(4, CasillaTypeEnum.Desconocido, CasillaTypeEnum.Desconocido, acuseReciboCatastro))
            .Filas.Add(New Fila(5, CasillaTypeEnum.Fallecido, CasillaTypeEnum.Fallecido, acuseReciboCatastro))
            .Filas.Add(New Fila(6, CasillaTypeEnum.Rehusado, CasillaTypeEnum.Rehusado, acuseReciboCatastro))
            .Filas.Add(New Fila(7, CasillaTypeEnum.NoSeHaceCargo1, CasillaTypeEnum.NoSeHaceCargo2, acuseReciboCatastro))
        End With

        With acuseReciboCatastro.CodigoBarras
            .TiposEsperados.Clear()
            .TiposEsperados.AddRange(New Barcode1DReaderType() {Barcode1DReaderType.Barcode1DReaderCode128, Barcode1DReaderType.Barcode1DReaderUPCA})
            ' With DebajoDeCasillas False, _DoOMR_BarCode does not push the search start below the
            ' last row. A container search that finds nothing would also fall back to the plain
            ' offset rectangle.
            .DebajoDeCasillas = False
            .Localizacion = New LocalizacionOffsetCasilla With {.DesplazamientoHorizontalCodigoBarras_mm = -38, _
                                                                 .DesplazamientoVerticalCodigoBarras_mm = -44, _
                                                                 .AnchuraCodigoBarras_mm = 110, _
                                                                 .AlturaCodigoBarras_mm = 30}
        End With

        With acuseReciboCatastro
            With .Casillas.CasillasSueltas
                ' _DoOMR_CasillasSueltas converts these values with the scan resolution. At 300
                ' dpi, 46.73 mm is about 552 px and 4.66 mm about 55 px, so the expected centre X
                ' is the first left box's Left + 27.5 + 552.
                .Add(New CasillaAislada(CasillaTypeEnum.EntregadoEnLista, "8. Entregado") With {
                     .DesplazamientoX = 46.73, .DesplazamientoY = 38.18,
                     .AnchoCasilla = 4.66, .AltoCasilla = 3.9})
                ' Same column as the loose box above, 3.47 mm lower, so both boxes share one left
                ' edge in the expected layout.
                .Add(New CasillaAislada(CasillaTypeEnum.NoEntregadoEnLista, "9. No retirado") With {
                     .DesplazamientoX = 46.73, .DesplazamientoY = 41.65,
                     .AnchoCasilla = 4.66, .AltoCasilla = 3.9})
            End With
        End With

        Return acuseReciboCatastro
    End Function

    ''' <summary>
    ''' Eight rows, and the last row carries different types in each column rather than two extra
    ''' rows. Box sizes are narrower than General's, and the fill thresholds are higher (0.15 and
    ''' 0.25).
    ''' </summary>
    Protected Function GetKnowModels_General8() As AcuseRecibo

        Dim acuseReciboGeneral8 As New AcuseRecibo
        acuseReciboGeneral8.Name = "General8"
        acuseReciboGeneral8.Id = "General 8 filas"
        acuseReciboGeneral8.RequiereRealzadoAdicional = False
        With acuseReciboGeneral8.Casillas
            .NumCasillasColumnaIzqda = 8
            .NumCasillasColumnaDcha = 8

            .ToleranciaAlineacionVertical_mm = 0.75
            .ToleranciaAlineacionHorizontal_mm = 0.75

            .AnchuraMinimaCasilla_mm = 3.3
            .AnchuraMaximaCasilla_mm = 4.7
            .AlturaMinimaCasilla_mm = 2.4
            .AlturaMaximaCasilla_mm = 3.9

            .Umbral_Dudosos = 0.15
            .Umbral_Marcados = 0.25

            .Filas.Add(New Fila(1, CasillaTypeEnum.EntregadoDomicilio, CasillaTypeEnum.EntregadoDomicilio, acuseReciboGeneral8))
            .Filas.Add(New Fila(2, CasillaTypeEnum.DireccionIncorrecta, CasillaTypeEnum.DireccionIncorrecta, acuseReciboGeneral8))
            .Filas.Add(New Fila(3, CasillaTypeEnum.AusenteReparto1, CasillaTypeEnum.AusenteReparto2, acuseReciboGeneral8))
            .Filas.Add(New Fila(4, CasillaTypeEnum.Desconocido, CasillaTypeEnum.Desconocido, acuseReciboGeneral8))
            .Filas.Add(New Fila(5, CasillaTypeEnum.Fallecido, CasillaTypeEnum.Fallecido, acuseReciboGeneral8))
            .Filas.Add(New Fila(6, CasillaTypeEnum.Rehusado, CasillaTypeEnum.Rehusado, acuseReciboGeneral8))
            .Filas.Add(New Fila(7, CasillaTypeEnum.NoSeHaceCargo1, CasillaTypeEnum.NoSeHaceCargo2, acuseReciboGeneral8))
            .Filas.Add(New Fila(8, CasillaTypeEnum.EntregadoEnLista, CasillaTypeEnum.NoEntregadoEnLista, acuseReciboGeneral8))
        End With

        With acuseReciboGeneral8.CodigoBarras
            .TiposEsperados.Clear()
            .TiposEsperados.AddRange(New Barcode1DReaderType() {Barcode1DReaderType.Barcode1DReaderCode128, Barcode1DReaderType.Barcode1DReaderUPCA})
            .Localizacion = New LocalizacionOffsetCasilla With {.DesplazamientoHorizontalCodigoBarras_mm = -3.5, _
                                                                 .DesplazamientoVerticalCodigoBarras_mm = 33.5, _
                                                                 .AnchuraCodigoBarras_mm = 63, _
                                                                 .AlturaCodigoBarras_mm = 12}
            .Localizacion = New LocalizacionOffsetCasilla With {.DesplazamientoHorizontalCodigoBarras_mm = -9, _
                                                                 .DesplazamientoVerticalCodigoBarras_mm = 36, _
                                                                 .AnchuraCodigoBarras_mm = 59, _
                                                                 .AlturaCodigoBarras_mm = 12}
        End With

        Return acuseReciboGeneral8

    End Function

    ''' <summary>
    ''' Eight rows with narrow boxes (2.0 to 2.5 mm wide). Code39 is accepted in addition to Code128
    ''' and UPC-A.
    ''' </summary>
    Protected Function GetKnowModels_Talavera() As AcuseRecibo

        Dim acuseReciboTalavera As New AcuseRecibo
        acuseReciboTalavera.Id = "Talavera"
        acuseReciboTalavera.Name = "Talavera"
        acuseReciboTalavera.RequiereRealzadoAdicional = True
        With acuseReciboTalavera.Casillas

            .NumCasillasColumnaIzqda = 8
            .NumCasillasColumnaDcha = 8

            .ToleranciaAlineacionVertical_mm = 0.75
            .ToleranciaAlineacionHorizontal_mm = 0.75

            .AnchuraMinimaCasilla_mm = 2.0
            .AnchuraMaximaCasilla_mm = 2.5
            .AlturaMinimaCasilla_mm = 2.5
            .AlturaMaximaCasilla_mm = 3.5

            .Umbral_Dudosos = 0.12
            .Umbral_Marcados = 0.15

            .Filas.Add(New Fila(1, CasillaTypeEnum.EntregadoDomicilio, CasillaTypeEnum.EntregadoDomicilio, acuseReciboTalavera))
            .Filas.Add(New Fila(2, CasillaTypeEnum.DireccionIncorrecta, CasillaTypeEnum.DireccionIncorrecta, acuseReciboTalavera))
            .Filas.Add(New Fila(3, CasillaTypeEnum.AusenteReparto1, CasillaTypeEnum.AusenteReparto2, acuseReciboTalavera))
            .Filas.Add(New Fila(4, CasillaTypeEnum.Desconocido, CasillaTypeEnum.Desconocido, acuseReciboTalavera))
            .Filas.Add(New Fila(5, CasillaTypeEnum.Fallecido, CasillaTypeEnum.Fallecido, acuseReciboTalavera))
            .Filas.Add(New Fila(6, CasillaTypeEnum.Rehusado, CasillaTypeEnum.Rehusado, acuseReciboTalavera))
            .Filas.Add(New Fila(7, CasillaTypeEnum.NoSeHaceCargo1, CasillaTypeEnum.NoSeHaceCargo2, acuseReciboTalavera))
            .Filas.Add(New Fila(8, CasillaTypeEnum.EntregadoEnLista, CasillaTypeEnum.NoEntregadoEnLista, acuseReciboTalavera))
        End With

        With acuseReciboTalavera.CodigoBarras
            .TiposEsperados.Clear()
            .TiposEsperados.AddRange(New Barcode1DReaderType() {Barcode1DReaderType.Barcode1DReaderCode128, Barcode1DReaderType.Barcode1DReaderUPCA, Barcode1DReaderType.Barcode1DReaderCode39})
            .Localizacion = New LocalizacionOffsetCasilla With {.DesplazamientoHorizontalCodigoBarras_mm = -22, _
                                                                 .DesplazamientoVerticalCodigoBarras_mm = 28, _
                                                                 .AnchuraCodigoBarras_mm = 88, _
                                                                 .AlturaCodigoBarras_mm = 16, _
                                                                 .BuscarMinimoBlobContenedor = True}
        End With

        Return acuseReciboTalavera

    End Function

    ''' <summary>
    ''' Nine rows per column. The barcode area lies far to the left of the boxes (-120 mm) and
    ''' slightly above them (-13 mm), and it is only 9 mm high.
    ''' </summary>
    Protected Function GetKnowModels_TalaveraApremio() As AcuseRecibo

        Dim acuseReciboTalavera As New AcuseRecibo
        acuseReciboTalavera.Id = "TalaveraApremio"
        acuseReciboTalavera.Name = "Talavera Apremio"
        acuseReciboTalavera.RequiereRealzadoAdicional = True
        With acuseReciboTalavera.Casillas

            .NumCasillasColumnaIzqda = 9
            .NumCasillasColumnaDcha = 9

            .ToleranciaAlineacionVertical_mm = 0.75
            .ToleranciaAlineacionHorizontal_mm = 0.75

            .AnchuraMinimaCasilla_mm = 2.3
            .AnchuraMaximaCasilla_mm = 3.2
            .AlturaMinimaCasilla_mm = 2.3
            .AlturaMaximaCasilla_mm = 4

            .Umbral_Dudosos = 0.12
            .Umbral_Marcados = 0.15

            .Filas.Add(New Fila(1, CasillaTypeEnum.EntregadoDomicilio, CasillaTypeEnum.EntregadoDomicilio, acuseReciboTalavera))
            .Filas.Add(New Fila(2, CasillaTypeEnum.DireccionIncorrecta, CasillaTypeEnum.DireccionIncorrecta, acuseReciboTalavera))
            .Filas.Add(New Fila(3, CasillaTypeEnum.AusenteReparto1, CasillaTypeEnum.AusenteReparto2, acuseReciboTalavera))
            .Filas.Add(New Fila(4, CasillaTypeEnum.Desconocido, CasillaTypeEnum.Desconocido, acuseReciboTalavera))
            .Filas.Add(New Fila(5, CasillaTypeEnum.Fallecido, CasillaTypeEnum.Fallecido, acuseReciboTalavera))
            .Filas.Add(New Fila(6, CasillaTypeEnum.Rehusado, CasillaTypeEnum.Rehusado, acuseReciboTalavera))
            .Filas.Add(New Fila(7, CasillaTypeEnum.NoSeHaceCargo1, CasillaTypeEnum.NoSeHaceCargo2, acuseReciboTalavera))
            .Filas.Add(New Fila(8, CasillaTypeEnum.EntregadoEnLista, CasillaTypeEnum.EntregadoEnLista, acuseReciboTalavera))
            .Filas.Add(New Fila(9, CasillaTypeEnum.NoEntregadoEnLista, CasillaTypeEnum.NoEntregadoEnLista, acuseReciboTalavera))
        End With

        With acuseReciboTalavera.CodigoBarras
            .TiposEsperados.Clear()
            .TiposEsperados.AddRange(New Barcode1DReaderType() {Barcode1DReaderType.Barcode1DReaderCode128, Barcode1DReaderType.Barcode1DReaderUPCA})
            .DebajoDeCasillas = False
            .Localizacion = New LocalizacionOffsetCasilla With {.DesplazamientoHorizontalCodigoBarras_mm = -120, _
                                                                 .DesplazamientoVerticalCodigoBarras_mm = -13, _
                                                                 .AnchuraCodigoBarras_mm = 94, _
                                                                 .AlturaCodigoBarras_mm = 9}
        End With

        Return acuseReciboTalavera

    End Function

    ''' <summary>
    ''' Same row layout as the eight-row Talavera model but with slightly larger boxes. The barcode
    ''' area is only 5 mm high and relies on the smallest-container search to grow it to a printed
    ''' frame.
    ''' </summary>
    Protected Function GetKnowModels_CiudadReal8() As AcuseRecibo

        Dim acuseReciboTalavera As New AcuseRecibo
        acuseReciboTalavera.Id = "CiudadReal8"
        acuseReciboTalavera.Name = "Ciudad Real 8 filas"
        acuseReciboTalavera.RequiereRealzadoAdicional = False
        With acuseReciboTalavera.Casillas

            .NumCasillasColumnaIzqda = 8
            .NumCasillasColumnaDcha = 8

            .ToleranciaAlineacionVertical_mm = 0.75
            .ToleranciaAlineacionHorizontal_mm = 0.75

            .AnchuraMinimaCasilla_mm = 3.1
            .AnchuraMaximaCasilla_mm = 4.5
            .AlturaMinimaCasilla_mm = 2.8
            .AlturaMaximaCasilla_mm = 4.7

            .Umbral_Dudosos = 0.12
            .Umbral_Marcados = 0.15

            .Filas.Add(New Fila(1, CasillaTypeEnum.EntregadoDomicilio, CasillaTypeEnum.EntregadoDomicilio, acuseReciboTalavera))
            .Filas.Add(New Fila(2, CasillaTypeEnum.DireccionIncorrecta, CasillaTypeEnum.DireccionIncorrecta, acuseReciboTalavera))
            .Filas.Add(New Fila(3, CasillaTypeEnum.AusenteReparto1, CasillaTypeEnum.AusenteReparto2, acuseReciboTalavera))
            .Filas.Add(New Fila(4, CasillaTypeEnum.Desconocido, CasillaTypeEnum.Desconocido, acuseReciboTalavera))
            .Filas.Add(New Fila(5, CasillaTypeEnum.Fallecido, CasillaTypeEnum.Fallecido, acuseReciboTalavera))
            .Filas.Add(New Fila(6, CasillaTypeEnum.Rehusado, CasillaTypeEnum.Rehusado, acuseReciboTalavera))
            .Filas.Add(New Fila(7, CasillaTypeEnum.NoSeHaceCargo1, CasillaTypeEnum.NoSeHaceCargo2, acuseReciboTalavera))
            .Filas.Add(New Fila(8, CasillaTypeEnum.EntregadoEnLista, CasillaTypeEnum.NoEntregadoEnLista, acuseReciboTalavera))
        End With

        With acuseReciboTalavera.CodigoBarras
            .TiposEsperados.Clear()
            .TiposEsperados.AddRange(New Barcode1DReaderType() {Barcode1DReaderType.Barcode1DReaderCode128, Barcode1DReaderType.Barcode1DReaderUPCA, Barcode1DReaderType.Barcode1DReaderCode39})
            .Localizacion = New LocalizacionOffsetCasilla With {.DesplazamientoHorizontalCodigoBarras_mm = -22, _
                                                                 .DesplazamientoVerticalCodigoBarras_mm = 35, _
                                                                 .AnchuraCodigoBarras_mm = 88, _
                                                                 .AlturaCodigoBarras_mm = 5, _
                                                                 .BuscarMinimoBlobContenedor = True}
        End With

        Return acuseReciboTalavera

    End Function

    ''' <summary>
    ''' Seven rows per column plus two loose boxes placed 25.56 mm to the left of the first left
    ''' box. The box size range is tight (4.3 to 5.3 mm wide) and the fill thresholds are higher
    ''' than General's.
    ''' </summary>
    Protected Function GetKnowModels_Torrelodones() As AcuseRecibo

        Dim acuseReciboTorrelodones As New AcuseRecibo
        acuseReciboTorrelodones.Id = "Torrelodones"
        acuseReciboTorrelodones.Name = "Torrelodones"
        acuseReciboTorrelodones.RequiereRealzadoAdicional = False
        With acuseReciboTorrelodones.Casillas
            .NumCasillasColumnaIzqda = 7
            .NumCasillasColumnaDcha = 7

            .ToleranciaAlineacionVertical_mm = 0.75
            .ToleranciaAlineacionHorizontal_mm = 0.75

            .AnchuraMinimaCasilla_mm = 4.3
            .AnchuraMaximaCasilla_mm = 5.3
            .AlturaMinimaCasilla_mm = 3.5
            .AlturaMaximaCasilla_mm = 4.5

            .Umbral_Dudosos = 0.15
            .Umbral_Marcados = 0.25

            .Filas.Add(New Fila(1, CasillaTypeEnum.EntregadoDomicilio, CasillaTypeEnum.EntregadoDomicilio, acuseReciboTorrelodones))
            .Filas.Add(New Fila(2, CasillaTypeEnum.DireccionIncorrecta, CasillaTypeEnum.DireccionIncorrecta, acuseReciboTorrelodones))
            .Filas.Add(New Fila(3, CasillaTypeEnum.AusenteReparto1, CasillaTypeEnum.AusenteReparto2, acuseReciboTorrelodones))
            .Filas.Add(New Fila(4, CasillaTypeEnum.Desconocido, CasillaTypeEnum.Desconocido, acuseReciboTorrelodones))
            .Filas.Add(New Fila(5, CasillaTypeEnum.Fallecido, CasillaTypeEnum.Fallecido, acuseReciboTorrelodones))
            .Filas.Add(New Fila(6, CasillaTypeEnum.Rehusado, CasillaTypeEnum.Rehusado, acuseReciboTorrelodones))
            .Filas.Add(New Fila(7, CasillaTypeEnum.NoSeHaceCargo1, CasillaTypeEnum.NoSeHaceCargo2, acuseReciboTorrelodones))

        End With

        With acuseReciboTorrelodones.CodigoBarras
            .TiposEsperados.Clear()
            .TiposEsperados.AddRange(New Barcode1DReaderType() {Barcode1DReaderType.Barcode1DReaderCode128, Barcode1DReaderType.Barcode1DReaderUPCA})
            .Localizacion = New LocalizacionOffsetCasilla With {.DesplazamientoHorizontalCodigoBarras_mm = -25, _
                                                                 .DesplazamientoVerticalCodigoBarras_mm = 56, _
                                                                 .AnchuraCodigoBarras_mm = 90, _
                                                                 .AlturaCodigoBarras_mm = 7, _
                                                                 .BuscarMinimoBlobContenedor = True}
        End With

        With acuseReciboTorrelodones
            With .Casillas.CasillasSueltas
                .Add(New CasillaAislada(CasillaTypeEnum.EntregadoEnLista, "8. Entregado") With {
                     .DesplazamientoX = -25.56, .DesplazamientoY = 36.41,
                     .AnchoCasilla = 4.66, .AltoCasilla = 3.9})
                .Add(New CasillaAislada(CasillaTypeEnum.NoEntregadoEnLista, "9. No retirado") With {
                     .DesplazamientoX = -25.56, .DesplazamientoY = 40.73,
                     .AnchoCasilla = 4.66, .AltoCasilla = 3.9})
            End With
        End With

        Return acuseReciboTorrelodones

    End Function

    ''' <summary>
    ''' The subclass instance carries its own configuration. This factory only exposes it through
    ''' the base AcuseRecibo type.
    ''' </summary>
    Protected Function GetKnowModels_Valteria8x8() As AcuseRecibo

        Dim acuseReciboValteria As AcuseRecibo = New AcuseReciboValteria8x8

        Return acuseReciboValteria

    End Function

    Protected Function GetKnowModels_Valteria7x9() As AcuseRecibo

        Dim acuseReciboValteria As AcuseRecibo = New AcuseReciboValteria7x9

        Return acuseReciboValteria

    End Function

    ''' <summary>
    ''' Nine rows like General, but with wide, short boxes (4.2 to 5.2 mm by 2.2 to 3.4 mm) and
    ''' thresholds of 0.15 and 0.25.
    ''' </summary>
    Protected Function GetKnowModels_Vigo() As AcuseRecibo

        Dim acuseReciboVigo As New AcuseRecibo
        acuseReciboVigo.Name = "Vigo"
        acuseReciboVigo.Id = "Vigo"
        acuseReciboVigo.RequiereRealzadoAdicional = False
        With acuseReciboVigo.Casillas
            .NumCasillasColumnaIzqda = 9
            .NumCasillasColumnaDcha = 9

            .ToleranciaAlineacionVertical_mm = 0.75
            .ToleranciaAlineacionHorizontal_mm = 0.75

            .AnchuraMinimaCasilla_mm = 4.2
            .AnchuraMaximaCasilla_mm = 5.2
            .AlturaMinimaCasilla_mm = 2.2
            .AlturaMaximaCasilla_mm = 3.4

            .Umbral_Dudosos = 0.15
            .Umbral_Marcados = 0.25

            .Filas.Add(New Fila(1, CasillaTypeEnum.EntregadoDomicilio, CasillaTypeEnum.EntregadoDomicilio, acuseReciboVigo))
            .Filas.Add(New Fila(2, CasillaTypeEnum.DireccionIncorrecta, CasillaTypeEnum.DireccionIncorrecta, acuseReciboVigo))
            .Filas.Add(New Fila(3, CasillaTypeEnum.AusenteReparto1, CasillaTypeEnum.AusenteReparto2, acuseReciboVigo))
            .Filas.Add(New Fila(4, CasillaTypeEnum.Desconocido, CasillaTypeEnum.Desconocido, acuseReciboVigo))
            .Filas.Add(New Fila(5, CasillaTypeEnum.Fallecido, CasillaTypeEnum.Fallecido, acuseReciboVigo))
            .Filas.Add(New Fila(6, CasillaTypeEnum.Rehusado, CasillaTypeEnum.Rehusado, acuseReciboVigo))
            .Filas.Add(New Fila(7, CasillaTypeEnum.NoSeHaceCargo1, CasillaTypeEnum.NoSeHaceCargo2, acuseReciboVigo))
            .Filas.Add(New Fila(8, CasillaTypeEnum.EntregadoEnLista, CasillaTypeEnum.EntregadoEnLista, acuseReciboVigo))
            .Filas.Add(New Fila(9, CasillaTypeEnum.NoEntregadoEnLista, CasillaTypeEnum.NoEntregadoEnLista, acuseReciboVigo))
        End With

        With acuseReciboVigo.CodigoBarras
            .TiposEsperados.Clear()
            .TiposEsperados.AddRange(New Barcode1DReaderType() {Barcode1DReaderType.Barcode1DReaderCode128, Barcode1DReaderType.Barcode1DReaderUPCA})
            .Localizacion = New LocalizacionOffsetCasilla With {.DesplazamientoHorizontalCodigoBarras_mm = -30, _
                                                                 .DesplazamientoVerticalCodigoBarras_mm = 31, _
                                                                 .AnchuraCodigoBarras_mm = 100, _
                                                                 .AlturaCodigoBarras_mm = 25}
        End With

        Return acuseReciboVigo

    End Function

    ''' <summary>
    ''' Seven rows per column, loose boxes for the list-delivery types, and a barcode area below the
    ''' boxes. Because both DebajoDeCasillas and the container search are on, a failed container
    ''' search makes CalculateBarCodeInitialRectangle use the right half of the page below the last
    ''' row.
    ''' </summary>
    Protected Function GetKnowModels_Cuenca() As AcuseRecibo

        Dim acuseReciboCuenca As New AcuseRecibo
        acuseReciboCuenca.Name = "Cuenca"
        acuseReciboCuenca.Id = "Cuenca"
        acuseReciboCuenca.RequiereRealzadoAdicional = False
        With acuseReciboCuenca.Casillas
            .NumCasillasColumnaIzqda = 7
            .NumCasillasColumnaDcha = 7

            .ToleranciaAlineacionVertical_mm = 0.75
            .ToleranciaAlineacionHorizontal_mm = 0.75

            .AnchuraMinimaCasilla_mm = 2.5
            .AnchuraMaximaCasilla_mm = 5.1
            .AlturaMinimaCasilla_mm = 2.5
            .AlturaMaximaCasilla_mm = 5.1

            .Umbral_Dudosos = 0.12
            .Umbral_Marcados = 0.15

            .Filas.Add(New Fila(1, CasillaTypeEnum.EntregadoDomicilio, CasillaTypeEnum.EntregadoDomicilio, acuseReciboCuenca))
            .Filas.Add(New Fila(2, CasillaTypeEnum.DireccionIncorrecta, CasillaTypeEnum.DireccionIncorrecta, acuseReciboCuenca))
            .Filas.Add(New Fila(3, CasillaTypeEnum.AusenteReparto1, CasillaTypeEnum.AusenteReparto2, acuseReciboCuenca))
            .Filas.Add(New Fila(4, CasillaTypeEnum.Desconocido, CasillaTypeEnum.Desconocido, acuseReciboCuenca))
            .Filas.Add(New Fila(5, CasillaTypeEnum.Fallecido, CasillaTypeEnum.Fallecido, acuseReciboCuenca))
            .Filas.Add(New Fila(6, CasillaTypeEnum.Rehusado, CasillaTypeEnum.Rehusado, acuseReciboCuenca))
            .Filas.Add(New Fila(7, CasillaTypeEnum.NoSeHaceCargo1, CasillaTypeEnum.NoSeHaceCargo2, acuseReciboCuenca))
        End With

        With acuseReciboCuenca
            With .Casillas.CasillasSueltas
                .Add(New CasillaAislada(CasillaTypeEnum.EntregadoEnLista, "8. Entregado") With {
                     .DesplazamientoX = -28, .DesplazamientoY = 34.5,
                     .AnchoCasilla = 4.49, .AltoCasilla = 3.73})
                .Add(New CasillaAislada(CasillaTypeEnum.NoEntregadoEnLista, "9. No retirado") With {
                     .DesplazamientoX = -28, .DesplazamientoY = 38,
                     .AnchoCasilla = 4.49, .AltoCasilla = 3.73})
            End With
        End With

        With acuseReciboCuenca.CodigoBarras
            .TiposEsperados.Clear()
            .TiposEsperados.AddRange(New Barcode1DReaderType() {Barcode1DReaderType.Barcode1DReaderCode128, Barcode1DReaderType.Barcode1DReaderUPCA})
            .DebajoDeCasillas = True
            .Localizacion = New LocalizacionOffsetCasilla With {.BuscarMinimoBlobContenedor = True, .DesplazamientoHorizontalCodigoBarras_mm = -20, _
                                                                 .DesplazamientoVerticalCodigoBarras_mm = 60, _
                                                                 .AnchuraCodigoBarras_mm = 80, _
                                                                 .AlturaCodigoBarras_mm = 5}
        End With

        Return acuseReciboCuenca

    End Function

    ''' <summary>
    ''' Holds the last rectangle handed to a barcode reader, as written by ChechBarCodeInRectangle
    ''' and SearchBarCodeZXING. The Nothing initial value is the empty Rectangle.
    ''' </summary>
    Public Property RectanguloBusquedaCodigoBarras As System.Drawing.Rectangle = Nothing


    ''' <summary>
    ''' Leaves both fields at their defaults. GdPictureImaging must still be set before any DoOMR
    ''' call.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal dataDirPath As String)
        _dataDirPath = dataDirPath
    End Sub

    Public Sub New(ByVal gdPictureImaging As GdPicture9.GdPictureImaging)
        _gdPictureImaging = gdPictureImaging
    End Sub

    Public Sub New(ByVal dataDirPath As String, ByVal gdPictureImaging As GdPicture9.GdPictureImaging)
        _dataDirPath = dataDirPath
        _gdPictureImaging = gdPictureImaging
    End Sub

    ''' <summary>
    ''' Base folder for the model XML file and the two type-list files written by SaveModels.
    ''' </summary>
    Public Property DataDirectory() As String
        Get
            Return _dataDirPath
        End Get
        Set(ByVal value As String)
            _dataDirPath = value
        End Set
    End Property

    ''' <summary>
    ''' The models file always sits directly in DataDirectory under a fixed name. LoadModels()
    ''' checks its existence to choose between the file and the built-in models.
    ''' </summary>
    Public ReadOnly Property GetModelsFilePath As String
        Get
            Return Path.Combine(DataDirectory, "ModelosAcuseDeRecibo.xml")
        End Get
    End Property

    ''' <summary>
    ''' Shared across instances and keyed by model Id. Ids missing here get DefaultLogo in
    ''' GetLogoFromAcuseRecibo. Several Talavera ids deliberately map to the same resource.
    ''' </summary>
    Private Shared Property KnownLogos As Dictionary(Of String, Bitmap) = _
        New Dictionary(Of String, Bitmap) From {
         {"General", My.Resources.General},
         {"TalaveraI", My.Resources.Talavera},
         {"TalaveraII", My.Resources.Talavera},
         {"TalaveraApremio", My.Resources.Talavera},
         {"TorrelodonesI", My.Resources.Torrelodones},
         {"TorrelodonesII", My.Resources.Torrelodones},
         {"Valteria", My.Resources.Valteria},
         {"Valteria7x9", My.Resources.Valteria}
         }

    ''' <summary>
    ''' Looks up the logo by exact Id and converts it to a WPF BitmapImage. The return type is
    ''' Object so callers need no WPF reference, and Nothing is returned when the WPF assembly
    ''' cannot be loaded.
    ''' </summary>
    Private Function GetLogoFromAcuseRecibo(ByVal AcuseRecibo As AcuseRecibo) As Object

        Dim logo As Bitmap
        If KnownLogos.ContainsKey(AcuseRecibo.Id) Then
            logo = KnownLogos(AcuseRecibo.Id)
        Else
            logo = My.Resources.DefaultLogo
        End If

        Try
            Return ToBitmapImage(logo)
        Catch ex As FileNotFoundException
            ' Sin WPF (Mono no tiene PresentationCore) el modelo queda sin imagen.
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Encodes the GDI+ bitmap as PNG into memory and decodes it as a BitmapImage. CacheOption
    ''' OnLoad makes EndInit read the whole stream, so the MemoryStream can be disposed when the
    ''' Using block ends.
    ''' </summary>
    Private Function ToBitmapImage(ByVal bitmap As Bitmap) As Object
        Using memory = New MemoryStream()
            bitmap.Save(memory, ImageFormat.Png)
            memory.Position = 0

            Dim bitmapImage As New System.Windows.Media.Imaging.BitmapImage()
            bitmapImage.BeginInit()
            bitmapImage.StreamSource = memory
            bitmapImage.CacheOption = System.Windows.Media.Imaging.BitmapCacheOption.OnLoad
            bitmapImage.EndInit()

            Return bitmapImage

        End Using
    End Function


    ''' <summary>
    ''' Returns the models from the XML file when it exists, otherwise the built-in list. In both
    ''' cases each model's Image is replaced by the logo chosen from its Id.
    ''' </summary>
    Public Function LoadModels() As List(Of AcuseRecibo)

        Dim ListaAcuseRecibo As List(Of AcuseRecibo)

        If File.Exists(Me.GetModelsFilePath) Then
            ListaAcuseRecibo = Me.LoadModels(Me.GetModelsFilePath)
        Else
            ListaAcuseRecibo = Me.GetKnowModels
        End If

        For Each acuseRecibo In ListaAcuseRecibo
            acuseRecibo.Image = Me.GetLogoFromAcuseRecibo(acuseRecibo)
        Next

        Return ListaAcuseRecibo

    End Function

    ''' <summary>
    ''' Returns Nothing when the file does not exist. Otherwise returns whatever the project
    ''' Serializer deserialises from the XML.
    ''' </summary>
    Public Function LoadModels(ByVal filePath As String) As List(Of AcuseRecibo)

        If Not File.Exists(filePath) Then Return Nothing

        Dim serializer As New Acuses.Utilidades.Serializer
        Dim ListAcuseRecibo As List(Of AcuseRecibo) = serializer.XMLDeSerialize(Of List(Of AcuseRecibo))(filePath)

        Return ListAcuseRecibo

    End Function

    Public Sub SaveModels(ByVal modelos As List(Of AcuseRecibo))
        Me.SaveModels(modelos, Me.GetModelsFilePath)
    End Sub

    ''' <summary>
    ''' Writes three XML files into the same folder: the models themselves, a list of every
    ''' CasillaTypeEnum value and a list of every Barcode1DReaderType value. The two lists give
    ''' someone editing the models file the valid type values.
    ''' </summary>
    Public Sub SaveModels(ByVal modelos As List(Of AcuseRecibo), ByVal filePath As String)

        'Crear directorio
        Dim dirPath As String = Path.GetDirectoryName(filePath)
        ' The folder is created first because the serializer writes directly to a path inside it.
        If Not Directory.Exists(dirPath) _
             Then Directory.CreateDirectory(dirPath)

        'Serializar acuses
        Dim serializer As New Acuses.Utilidades.Serializer
        serializer.XMLSerialize(filePath, modelos)

        'Serializar tipos de casilla
        Dim typePath As String = Path.Combine(dirPath, "Tipos-de-casilla.xml")
        ' Enumerates every defined enum value, so the file grows automatically when a new box type
        ' is added.
        Dim types As New List(Of CasillaTypeEnum)
        For Each value In [Enum].GetValues(GetType(CasillaTypeEnum))
            types.Add(CType(value, CasillaTypeEnum))
        Next
        serializer.XMLSerialize(typePath, types)


        'Serializar tipos de codigo de barras
        Dim barCodePath As String = Path.Combine(dirPath, "Tipos-de-codigo-barra.xml")
        ' Same approach for the GdPicture barcode enum, so every reader type GdPicture defines is
        ' listed.
        Dim barCodeTypes As New List(Of Barcode1DReaderType)
        For Each value In [Enum].GetValues(GetType(Barcode1DReaderType))
            barCodeTypes.Add(CType(value, Barcode1DReaderType))
        Next
        serializer.XMLSerialize(barCodePath, barCodeTypes)

    End Sub

    Public Property GdPictureImaging() As GdPicture9.GdPictureImaging
        Set(ByVal value As GdPicture9.GdPictureImaging)
            Me._gdPictureImaging = value
        End Set
        Get
            Return Me._gdPictureImaging
        End Get
    End Property

    ''' <summary>
    ''' Loads the file into a new GdPicture image and runs the id-based pipeline on it. A load
    ''' failure is reported through OmrOk, LastErrorMessage and the return value rather than an
    ''' exception. The loaded image is released after the pipeline returns.
    ''' </summary>
    Public Function DoOMR(ByVal imgPath As String, ByVal modelo As Acuses.AcuseRecibo) As Boolean

        Dim imgID = _gdPictureImaging.CreateGdPictureImageFromFile(imgPath)
        If _gdPictureImaging.GetStat <> GdPictureStatus.OK Then
            modelo.OmrOk = False
            modelo.LastErrorMessage = "No se ha podido abrir la imagen"
            Me._lastErrorMessage = modelo.LastErrorMessage
            Return False
        End If

        Dim result As Boolean = DoOMR(imgID, modelo)
        _gdPictureImaging.ReleaseGdPictureImage(imgID)

        Return result

    End Function

    ''' <summary>
    ''' Runs the pipeline and evaluates the result with ValidarAcuseRecibo.
    ''' </summary>
    Public Function DoOMR(ByVal idOriginalBitmap As Integer, ByVal modelo As Acuses.AcuseRecibo) As Boolean

        Return DoOMR(idOriginalBitmap, modelo, False)

    End Function

    ''' <summary>
    ''' Full pipeline from a GdPicture image id. It prepares the AForge images, registers the
    ''' deskewed image as a second GdPicture image for barcode reading, and runs box detection and
    ''' barcode reading. The Finally block releases everything it created, whether detection
    ''' succeeded or threw.
    ''' </summary>
    Public Function DoOMR(ByVal idOriginalBitmap As Integer, ByVal modelo As Acuses.AcuseRecibo, ByVal noEvaluarResultado As Boolean) As Boolean

        If _gdPictureImaging Is Nothing Then
            Throw New Exception("GdPictureImaging property is not assigned")
        End If

        Dim preparedImageId As Integer = 0
        Dim skewedImage As AForge.Imaging.UnmanagedImage = Nothing
        Dim preparedImage As AForge.Imaging.UnmanagedImage = Nothing
        Try

            ' The resolution is read from the original because the AForge images carry none. It is
            ' reapplied to the GdPicture copy and passed on so every millimetre-to-pixel
            ' conversion uses the scan's real dpi.
            Dim HorizontalResolution As Single = _gdPictureImaging.GetHorizontalResolution(idOriginalBitmap)
            Dim VerticalResolution As Single = _gdPictureImaging.GetVerticalResolution(idOriginalBitmap)

            PrepareImagesForOMR(idOriginalBitmap, _
                                modelo, _
                                skewedImage, _
                                preparedImage)

            ' Built from skewedImage, the rotated original, not from the binarised preparedImage.
            ' Barcode reading therefore sees the full-tone deskewed scan, while box detection
            ' works on the binary image.
            Using bmpPrepared As Bitmap = skewedImage.ToManagedImage()
                bmpPrepared.SetResolution(HorizontalResolution, VerticalResolution)
                preparedImageId = _gdPictureImaging.CreateGdPictureImageFromBitmap(bmpPrepared)
            End Using

            ' The Single resolutions are converted to the Integer parameters, so a 300.0 dpi scan
            ' arrives as 300.
            Return DoOMR(modelo, noEvaluarResultado, preparedImageId, skewedImage, preparedImage, HorizontalResolution, VerticalResolution)

        Catch ex As Exception
            ' Logs and rethrows, so callers still receive the exception while the Finally block
            ' disposes the images.
            SimpleLog.Log(ex)
            Throw
        Finally
            If preparedImageId <> 0 Then _gdPictureImaging.ReleaseGdPictureImage(preparedImageId)
            If skewedImage IsNot Nothing Then skewedImage.Dispose()
            If preparedImage IsNot Nothing Then preparedImage.Dispose()

        End Try

    End Function


    Public Sub PrepareImagesForOMR(ByVal idOriginalBitmap As Integer, ByVal modelo As Acuses.AcuseRecibo, ByRef skewedImage As AForge.Imaging.UnmanagedImage, ByRef preparedImage As AForge.Imaging.UnmanagedImage)

        PrepareImagesForOMR(idOriginalBitmap, modelo, skewedImage, preparedImage, False)

    End Sub

    ''' <summary>
    ''' Clones the GdPicture bitmap, converts it to an AForge image, deskews it and binarises the
    ''' deskewed copy. The two ByRef outputs are new images owned by the caller, who must dispose
    ''' them (DoOMR does so in its Finally). The intermediate bitmap and image are disposed at the
    ''' end of the Using blocks.
    ''' </summary>
    Public Sub PrepareImagesForOMR(ByVal idOriginalBitmap As Integer, ByVal modelo As Acuses.AcuseRecibo, ByRef skewedImage As AForge.Imaging.UnmanagedImage, ByRef preparedImage As AForge.Imaging.UnmanagedImage, ByVal saveImages As Boolean)


        Using originalBitmap As Bitmap = Me._gdPictureImaging.GetBitmapFromGdPictureImage(idOriginalBitmap).Clone

            Using originalImage As AForge.Imaging.UnmanagedImage = Me.BitmapToUnmanagedImage(originalBitmap)

                skewedImage = Me.SkewImage(originalImage)
                ' NumeroErosionesPrevias comes from the model, so models can thicken thin printed
                ' lines before thresholding.
                preparedImage = Me.PrepareImage(skewedImage, modelo.NumeroErosionesPrevias, modelo.RequiereRealzadoAdicional)

                ' Diagnostic dumps are written only when a debugger is attached and the folder
                ' exists. Each write has its own empty Catch, so a failed save never affects
                ' detection.
                If System.Diagnostics.Debugger.IsAttached And Directory.Exists("C:\temp") Then

                    Try

                        Using bmpSkewed As Bitmap = skewedImage.ToManagedImage()
                            bmpSkewed.SetResolution(originalBitmap.HorizontalResolution, originalBitmap.VerticalResolution)
                            bmpSkewed.Save("C:\temp\skewedImage.png", ImageFormat.Png)
                        End Using
                    Catch ex2 As Exception
                    End Try

                    Try
                        Using bmpPrepared As Bitmap = preparedImage.ToManagedImage()
                            bmpPrepared.SetResolution(originalBitmap.HorizontalResolution, originalBitmap.VerticalResolution)
                            bmpPrepared.Save("C:\temp\preparedImage.png", ImageFormat.Png)
                        End Using
                    Catch ex2 As Exception
                    End Try

                End If

            End Using

        End Using

    End Sub

    ''' <summary>
    ''' Final stage: boxes first, then barcode, then evaluation. The order matters because _DoOMR
    ''' fills the box rectangles and computes the barcode search rectangle from the first left box,
    ''' which _DoOMR_BarCode needs. Returns True whenever both detections succeed, even if
    ''' ValidarAcuseRecibo then writes an error message into the model.
    ''' </summary>
    Public Function DoOMR(ByVal modelo As Acuses.AcuseRecibo, ByVal noEvaluarResultado As Boolean, ByVal skewedImageID As Integer, ByVal skewedImage As AForge.Imaging.UnmanagedImage, ByVal preparedImage As AForge.Imaging.UnmanagedImage, ByVal horizontalResolution As Integer, ByVal verticalResolution As Integer) As Boolean

        Me._lastErrorMessage = String.Empty

        ' Any failure message written by the box step is copied into the model before returning
        ' False, so a caller can show why detection stopped.
        If Not Me._DoOMR(preparedImage, horizontalResolution, verticalResolution, modelo) Then
            modelo.OmrOk = False
            modelo.LastErrorMessage = Me._lastErrorMessage
            Return False
        End If

        If Not Me._DoOMR_BarCode(skewedImageID, preparedImage, modelo) Then
            modelo.OmrOk = False
            modelo.LastErrorMessage = Me._lastErrorMessage
            Return False
        End If

        modelo.OmrOk = True
        modelo.LastErrorMessage = String.Empty
        ' With noEvaluarResultado the overall result is set to No_definida and validation is
        ' skipped. The individual box states from CalcularMarcados are still set.
        If noEvaluarResultado Then
            modelo.Casillas.Resultado = CasillaTypeEnum.No_definida
        Else
            modelo.ValidarAcuseRecibo()
            Me._lastErrorMessage = modelo.LastErrorMessage
        End If

        Return True

    End Function

    ''' <summary>
    ''' Clears the previous barcode fields, clips the search rectangle to the image, and tries
    ''' GdPicture and then ZXing. It classifies the outcome as not found, wrong type or accepted.
    ''' TipoDetectado 0 is the "nothing read" marker that the final checks rely on.
    ''' </summary>
    Private Function _DoOMR_BarCode(ByVal skewedImageID As Integer, ByVal preparedImage As UnmanagedImage, ByVal modelo As Acuses.AcuseRecibo) As Boolean

        modelo.CodigoBarras.TipoDetectado = 0
        modelo.CodigoBarras.Valor = String.Empty
        modelo.CodigoBarras.IndiceConfianza = 0

        'Si no definimos el tipo de codigo de barra se hace OMR de las casillas nd debe ser definido 
        If modelo.CodigoBarras.TiposEsperados.Count = 0 Then Return True

        ' Localizacion.Rectangulo was computed by CalculateBarCodeInitialRectangle during _DoOMR,
        ' so this method must run after it.
        Dim startX As Integer = modelo.CodigoBarras.Localizacion.Rectangulo.Left
        Dim startY As Integer = modelo.CodigoBarras.Localizacion.Rectangulo.Top

        ' Only for plain offset rectangles below the boxes: the start is pushed below the last
        ' left box by one average row gap. Example: a lowest Bottom of 1000 with eight gaps
        ' summing to 80 px gives a spacing of 10 and a start Y of at least 1011.
        If Not modelo.CodigoBarras.Localizacion.BuscarMinimoBlobContenedor And modelo.CodigoBarras.DebajoDeCasillas Then
            Dim BottomMax As Integer = modelo.Casillas.Filas.Max(Function(f As Fila) As Integer
                                                                     Return f.CasillaIzqda.Rectangulo.Bottom
                                                                 End Function)
            Dim rowSpacing As Integer = 0
            For i As Integer = 0 To modelo.Casillas.Filas.Count - 2
                rowSpacing += modelo.Casillas.Filas(i + 1).CasillaIzqda.Rectangulo.Top - _
                    modelo.Casillas.Filas(i).CasillaIzqda.Rectangulo.Bottom
            Next
            ' Integer over Integer with / gives a Double, which is rounded back into the Integer,
            ' so gaps averaging 10.5 become 10 under banker's rounding.
            rowSpacing = rowSpacing / (modelo.Casillas.Filas.Count - 1)
            startY = System.Math.Max(startY, BottomMax + rowSpacing + 1)
        End If

        ' Negative millimetre offsets (such as -38 or -120 mm) can put the start outside the
        ' image, so it is clamped to the top-left corner.
        If startX < 0 Then startX = 0
        If startY < 0 Then startY = 0

        Dim imgWidth As Integer = Me._gdPictureImaging.GetWidth(skewedImageID)
        Dim imgHeight As Integer = Me._gdPictureImaging.GetHeight(skewedImageID)
        ' The width stops at whichever comes first, the image edge or the rectangle's right edge,
        ' minus one pixel. Example: image width 2480, startX 100 and Right 1500 give Min(2380,
        ' 1400) - 1 = 1399.
        Dim width As Integer = System.Math.Min(imgWidth - startX, modelo.CodigoBarras.Localizacion.Rectangulo.Right - startX) - 1
        Dim height As Integer = System.Math.Min(imgHeight - startY, modelo.CodigoBarras.Localizacion.Rectangulo.Bottom - startY) - 1

        Dim found As Boolean = False
        ' A clipped rectangle with no area skips both readers, which leaves TipoDetectado at 0 and
        ' produces the "not detected" message.
        If width > 0 And height > 0 Then
            If Not found Then found = Me.SearchBarCodeGdPicture(modelo, skewedImageID, preparedImage, startX, startY, width, height)
            ' ZXing runs only when GdPicture found nothing of an expected type, and it overwrites
            ' the barcode fields only if it decodes something.
            If Not found Then found = Me.SearchBarCodeZXING(modelo, skewedImageID, startX, startY, width, height)
        End If

        If modelo.CodigoBarras.TipoDetectado = 0 Then
            Me._lastErrorMessage = "No se ha detectado el código de barras"
            Return False
        ElseIf Not modelo.CodigoBarras.TipoDetectadoOK Then
            ' Builds the expected-type list for the message by stripping the enum prefix, so
            ' Code128 and UPCA read as "Code128, UPCA".
            Dim typeNames As String = String.Empty
            For Each typeCB As GdPicture9.Barcode1DReaderType In modelo.CodigoBarras.TiposEsperados
                Dim typeName As String = typeCB.ToString.Replace("Barcode1DReader", "")
                If Not String.IsNullOrEmpty(typeNames) Then typeNames &= ", "
                typeNames &= typeName
            Next
            Me._lastErrorMessage = "Código de barras incorrecto" & _
                 " (" & modelo.CodigoBarras.Valor & "). " & _
                 "Se esperada " & typeNames & _
                 " pero se ha detectado " & modelo.CodigoBarras.TipoDetectado.ToString.Replace("Barcode1DReader", "")
            Return False
        Else
            modelo.CodigoBarras.Valor.EndsWith("/")
            ' Any accepted read is given a fixed confidence of 100, and neither reader's own
            ' confidence is used.
            modelo.CodigoBarras.IndiceConfianza = 100
            Return True
        End If


    End Function

    ''' <summary>
    ''' Fallback reader. It crops the search rectangle from a greyscale copy of the deskewed image
    ''' and runs up to four decode attempts of increasing effort. It maps the ZXing format to the
    ''' GdPicture enum so TipoDetectadoOK can judge it like a GdPicture result. Returns True only
    ''' for an accepted type.
    ''' </summary>
    Private Function SearchBarCodeZXING(ByVal modelo As AcuseRecibo, ByVal skewedImageID As Integer, ByVal startX As Integer, ByVal startY As Integer, ByVal width As Integer, ByVal height As Integer) As Boolean


        Me.RectanguloBusquedaCodigoBarras = New System.Drawing.Rectangle(startX, startY, width, height)

        Using bmp As Bitmap = Me._gdPictureImaging.GetBitmapFromGdPictureImage(skewedImageID).Clone

            Dim grayScaleImg As Bitmap = Nothing
            ' An 8 bpp image is used as is, so grayScaleImg may be the same object as bmp. The
            ' disposals below therefore check identity first.
            If bmp.PixelFormat = PixelFormat.Format8bppIndexed Then
                grayScaleImg = bmp
            Else
                grayScaleImg = Grayscale.CommonAlgorithms.BT709.Apply(bmp)
            End If

            Using bmpCroppedBitmap As Bitmap = New AForge.Imaging.Filters.Crop(New Rectangle(startX, startY, width, height)).Apply(grayScaleImg)

                If System.Diagnostics.Debugger.IsAttached Then
                    bmpCroppedBitmap.Save("C:\temp\croppedBitmap.png", ImageFormat.Png)
                End If

                Dim reader As New ZXing.BarcodeReader
                reader.Options.TryHarder = False

                Dim result As ZXing.Result = Nothing
                ' The filters in steps 3 and 4 work in place on the same crop. Step 4 therefore
                ' thresholds the image that step 3 already smoothed and sharpened, and step 2's
                ' TryHarder stays on for the later steps.
                For i As Integer = 1 To 4
                    Select Case i
                        Case 1

                        Case 2
                            reader.Options.TryHarder = True
                        Case 3
                            Dim sharpenFilter As Sharpen = New Sharpen
                            Call New ConservativeSmoothing().ApplyInPlace(bmpCroppedBitmap)
                            sharpenFilter.ApplyInPlace(bmpCroppedBitmap)
                        Case 4
                            Dim BradleyLocalThresholding As New BradleyLocalThresholding
                            BradleyLocalThresholding.ApplyInPlace(bmpCroppedBitmap)

                    End Select

                    Try
                        result = reader.Decode(bmpCroppedBitmap)
                    Catch ex As Exception
                        result = Nothing
                        Exit For
                    End Try

                    If result IsNot Nothing Then
                        Exit For
                    End If

                Next

                If result IsNot Nothing Then

                    ' ZXing formats without a counterpart here leave TipoDetectado at 0, which
                    ' _DoOMR_BarCode reports as not detected even though a value was read.
                    Select Case result.BarcodeFormat

                        Case ZXing.BarcodeFormat.CODE_39
                            modelo.CodigoBarras.TipoDetectado = Barcode1DReaderType.Barcode1DReaderCode39
                        Case ZXing.BarcodeFormat.CODABAR
                            modelo.CodigoBarras.TipoDetectado = Barcode1DReaderType.Barcode1DReaderCodabar
                        Case ZXing.BarcodeFormat.CODE_93
                            modelo.CodigoBarras.TipoDetectado = Barcode1DReaderType.Barcode1DReaderCODE93
                        Case ZXing.BarcodeFormat.CODE_128
                            modelo.CodigoBarras.TipoDetectado = Barcode1DReaderType.Barcode1DReaderCode128
                        Case ZXing.BarcodeFormat.EAN_13
                            modelo.CodigoBarras.TipoDetectado = Barcode1DReaderType.Barcode1DReaderEAN13
                        Case ZXing.BarcodeFormat.EAN_8
                            modelo.CodigoBarras.TipoDetectado = Barcode1DReaderType.Barcode1DReaderEAN8
                        Case ZXing.BarcodeFormat.ITF
                            modelo.CodigoBarras.TipoDetectado = Barcode1DReaderType.Barcode1DReaderInterleaved2of5
                        Case ZXing.BarcodeFormat.UPC_A
                            modelo.CodigoBarras.TipoDetectado = Barcode1DReaderType.Barcode1DReaderUPCA
                        Case ZXing.BarcodeFormat.UPC_E
                            modelo.CodigoBarras.TipoDetectado = Barcode1DReaderType.Barcode1DReaderUPCE
                        Case Else
                            modelo.CodigoBarras.TipoDetectado = 0
                    End Select

                    modelo.CodigoBarras.Valor = result.Text
                    ' ZXing 1D results give points along the scan line, so the rectangle spans
                    ' from the first to the last point with a nominal height of 1. The points are
                    ' relative to the cropped bitmap.
                    modelo.CodigoBarras.RectanguloDetectado = New Rectangle(result.ResultPoints.First.X, _
                                                                            result.ResultPoints.First.Y, _
                                                                            result.ResultPoints.Last.X - result.ResultPoints.First.X, _
                                                                            1)

                    If grayScaleImg IsNot bmp Then grayScaleImg.Dispose()
                    If Not modelo.CodigoBarras.TipoDetectadoOK Then
                        Return False
                    Else
                        Return True
                    End If

                End If

            End Using

            If grayScaleImg IsNot bmp Then grayScaleImg.Dispose()

        End Using

        Return False

    End Function

    ''' <summary>
    ''' Primary reader. It trims blank margins off the search rectangle on the binarised image and
    ''' scans the deskewed image with GdPicture. If that fails, it retries on up to five
    ''' progressively smaller rectangles. On success it copies value, type and position from
    ''' GdPicture's first result.
    ''' </summary>
    Private Function SearchBarCodeGdPicture(ByVal modelo As AcuseRecibo, ByVal skewedImageID As Integer, ByVal preparedImage As UnmanagedImage, ByVal startX As Integer, ByVal startY As Integer, ByVal width As Integer, ByVal height As Integer) As Boolean

        Dim found As Boolean = False

        ' Margins are trimmed top, left, right, bottom, in that order. Each loop moves one edge
        ' inward while the segment along it tests blank, so later edges are checked over the
        ' already shortened spans.
        Do While Me._shapesHelper.CheckSegmentoBlanco(preparedImage, startX, startY, startX + width - 1, startY)
            startY += 1
            height -= 1
        Loop

        Do While Me._shapesHelper.CheckSegmentoBlanco(preparedImage, startX, startY, startX, startY + height - 1)
            startX += 1
            width -= 1
        Loop

        Do While Me._shapesHelper.CheckSegmentoBlanco(preparedImage, startX + width - 1, startY, startX + width - 1, startY + height - 1)
            width -= 1
        Loop

        Do While Me._shapesHelper.CheckSegmentoBlanco(preparedImage, startX, startY + height - 1, startX + width - 1, startY + height - 1)
            height -= 1
        Loop

        If Me.ChechBarCodeInRectangle(skewedImageID, startX, startY, width, height, modelo.CodigoBarras.TiposEsperados) Then
            found = True
        End If

        If Not found Then
            ' Tratar de encontrarlo ajustando / retraiendo el rectangulo
            For i As Integer = 1 To 5
                startY += 1
                startX += 1
                width -= 5
                height -= 5
                ' Stops before GdPicture receives a rectangle with no area or one whose origin
                ' lies outside the image.
                If width < 1 OrElse height < 1 OrElse startX >= preparedImage.Width OrElse startY >= preparedImage.Height Then Exit For

                If Me.ChechBarCodeInRectangle(skewedImageID, startX, startY, width, height, modelo.CodigoBarras.TiposEsperados) Then
                    found = True
                    Exit For
                End If
            Next
        End If


        If found Then
            ' GdPicture result indices start at 1, and ChechBarCodeInRectangle accepted only scans
            ' with exactly one barcode, so index 1 is that barcode.
            Dim itemIndex As Integer = 1

            ' The reader's corner coordinates are treated as relative to the ROI, hence the added
            ' search origin. Corners 1 and 3 are opposite, so their differences give width and
            ' height.
            modelo.CodigoBarras.RectanguloDetectado = New System.Drawing.Rectangle(startX + Me._gdPictureImaging.Barcode1DReaderGetBarcodeX1(itemIndex), _
                                          startY + Me._gdPictureImaging.Barcode1DReaderGetBarcodeY1(itemIndex), _
                                          Me._gdPictureImaging.Barcode1DReaderGetBarcodeX3(itemIndex) - Me._gdPictureImaging.Barcode1DReaderGetBarcodeX1(itemIndex), _
                                          Me._gdPictureImaging.Barcode1DReaderGetBarcodeY3(itemIndex) - Me._gdPictureImaging.Barcode1DReaderGetBarcodeY1(itemIndex))
            modelo.CodigoBarras.Valor = Me._gdPictureImaging.Barcode1DReaderGetBarcodeValue(itemIndex)
            modelo.CodigoBarras.TipoDetectado = Me._gdPictureImaging.Barcode1DReaderGetBarcodeType(itemIndex)
            ' An unexpected type still leaves its value and type in the model. If ZXing then finds
            ' nothing, _DoOMR_BarCode builds its "wrong barcode" message from these values.
            If Not modelo.CodigoBarras.TipoDetectadoOK Then
                found = False
            End If
        End If

        Return found

    End Function

    ''' <summary>
    ''' Sets the ROI on the shared imaging object, records the rectangle in
    ''' RectanguloBusquedaCodigoBarras and runs one GdPicture 1D scan. Succeeds only when the scan
    ''' returns OK and exactly one barcode, so zero or two-plus barcodes in the area both count as
    ''' failure.
    ''' </summary>
    Private Function ChechBarCodeInRectangle(ByVal imageId As Integer, ByVal startX As Integer, ByVal startY As Integer, ByVal width As Integer, ByVal height As Integer, ByVal expectedBarCodeTypes As List(Of Barcode1DReaderType)) As Boolean

        ' The ROI persists on the shared object after this call. Resetting first keeps a previous
        ' search area from affecting the new one.
        Me._gdPictureImaging.ResetROI()
        Me._gdPictureImaging.SetROI(startX, startY, width, height)

        Me.RectanguloBusquedaCodigoBarras = New System.Drawing.Rectangle(startX, startY, width, height)

        Dim expectedBarCodeType As Barcode1DReaderType = 0
        ' The reader types are bit flags, so ORing Code128 and UPCA builds one mask that lets a
        ' single scan look for both.
        For Each barCodeType As GdPicture9.Barcode1DReaderType In expectedBarCodeTypes
            expectedBarCodeType = expectedBarCodeType Or barCodeType
        Next

        Dim Status As GdPictureStatus = Me._gdPictureImaging.Barcode1DReaderDoScan(imageId, Barcode1DReaderScanMode.BestQuality, expectedBarCodeType, False, 1)

        Dim barcodesCount = Me._gdPictureImaging.Barcode1DReaderGetBarcodeCount
        If Status = GdPictureStatus.OK AndAlso barcodesCount = 1 Then
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Runs blob detection once on the binarised image. The same blob array feeds column detection
    ''' and the smallest-container barcode search. The steps must keep this order: the column step
    ''' fills the first left box, which locates the barcode area and the loose boxes, and it
    ''' measures the line thickness that the loose-box search needs.
    ''' </summary>
    Protected Function _DoOMR(ByVal preparedImage As UnmanagedImage, ByVal horizontalresolution As Integer, ByVal verticalResolution As Integer, ByVal modelo As Acuses.AcuseRecibo) As Boolean

        Dim bCounter As New BlobCounter
        bCounter.ProcessImage(preparedImage)
        Dim blobs As Blob() = bCounter.GetObjectsInformation()

        ' Defaults of one pixel are used until CalcularGrosorLineasDivisorias measures real values
        ' inside the column step.
        Dim grosorMedioLineasDivisorias As Single = 1
        Dim grosorMaximoLineasDivisorias As Single = 1

        If Me._DoOMR_CasillasEnColumnas(preparedImage, blobs, horizontalresolution, verticalResolution, modelo, grosorMedioLineasDivisorias, grosorMaximoLineasDivisorias) = False Then
            Return False
        End If

        If Me.CalculateBarCodeInitialRectangle(preparedImage, blobs, horizontalresolution, verticalResolution, modelo) = False Then
            Return False
        End If

        If Me._DoOMR_CasillasSueltas(preparedImage, blobs, horizontalresolution, verticalResolution, grosorMedioLineasDivisorias, grosorMaximoLineasDivisorias, modelo) = False Then
            Return False
        End If

        ' Runs last so that loose boxes, whose fill is computed in _DoOMR_CasillasSueltas, are
        ' classified along with the column boxes.
        CalcularMarcados(preparedImage, modelo)

        _lastErrorMessage = String.Empty
        Return True

    End Function

    ''' <summary>
    ''' Finds the two box columns and cleans them: removes unframed, nested and outlying blobs and
    ''' measures the divider-line thickness. It then adds a missing top box, extends short columns,
    ''' corrects a one-row shift, trims surplus boxes and equalises sizes. Finally it requires exact
    ''' counts and copies fill ratios and rectangles into the model rows. The measured thicknesses
    ''' return to _DoOMR ByRef.
    ''' </summary>
    Protected Function _DoOMR_CasillasEnColumnas(ByVal preparedImage As UnmanagedImage, ByVal blobs As Blob(), ByVal horizontalresolution As Integer, ByVal verticalResolution As Integer, ByVal modelo As Acuses.AcuseRecibo, ByRef grosorMedioLineasDivisorias As Single, ByRef grosorMaximoLineasDivisorias As Single) As Boolean

        ' Millimetres become pixels by multiplying by dpi / 25.4 and rounding into Integer. At 300
        ' dpi, 0.75 mm gives 8.86, so 9 px, and 5.1 mm gives 60.2, so 60 px.
        Dim toleranciaAlineacionVertical As Integer = modelo.Casillas.ToleranciaAlineacionVertical_mm * verticalResolution / 25.4
        Dim toleranciaAlineacionHorizontal As Integer = modelo.Casillas.ToleranciaAlineacionHorizontal_mm * horizontalresolution / 25.4
        Dim AnchuraMinimaCasilla As Integer = modelo.Casillas.AnchuraMinimaCasilla_mm * horizontalresolution / 25.4
        Dim AnchuraMaximaCasilla As Integer = modelo.Casillas.AnchuraMaximaCasilla_mm * horizontalresolution / 25.4
        Dim AlturaMinimaCasilla As Integer = modelo.Casillas.AlturaMinimaCasilla_mm * verticalResolution / 25.4
        Dim AlturaMaximaCasilla As Integer = modelo.Casillas.AlturaMaximaCasilla_mm * verticalResolution / 25.4

        ' Detectar columnas de casillas
        Dim columnasUltimaCasillaDetectada As List(Of List(Of Blob)) = ObtenerColumnas(blobs, horizontalresolution, verticalResolution, 2, toleranciaAlineacionVertical, AnchuraMinimaCasilla, AlturaMinimaCasilla, AnchuraMaximaCasilla, AlturaMaximaCasilla)

        ' ObtenerColumnas returns at most two groups, so only the zero and one cases need
        ' messages.
        Select Case columnasUltimaCasillaDetectada.Count
            Case 0
                _lastErrorMessage = "El modelo define dos columnas de casillas pero no se ha podido detectar ninguna."
                Return False
            Case 1
                _lastErrorMessage = "El modelo define dos columnas de casillas pero sólo se ha detectado una."
                Return False
        End Select

        ' Up to three missing boxes per column are tolerated here because AutocompletarColumna can
        ' extrapolate them. A nine-box model needs at least six.
        If columnasUltimaCasillaDetectada.First.Count < modelo.Casillas.NumCasillasColumnaIzqda - 3 Then
            _lastErrorMessage = String.Format("La columna izquierda no tiene suficientes casillas. El modelo define {0} pero sólo se han detectado {1}", modelo.Casillas.NumCasillasColumnaIzqda, columnasUltimaCasillaDetectada.First.Count)
            Return False
        End If

        If columnasUltimaCasillaDetectada.Last.Count < modelo.Casillas.NumCasillasColumnaDcha - 3 Then
            _lastErrorMessage = String.Format("La columna derecha no tiene suficientes casillas. El modelo define {0} pero sólo se han detectado {1}", modelo.Casillas.NumCasillasColumnaDcha, columnasUltimaCasillaDetectada.Last.Count)
            Return False
        End If

        Dim MiColumnaIzqda As New MyBlobs(columnasUltimaCasillaDetectada.First, modelo.Casillas.NumCasillasColumnaIzqda)
        Dim MiColumnaDcha As New MyBlobs(columnasUltimaCasillaDetectada.Last, modelo.Casillas.NumCasillasColumnaDcha)

        ' The list holds the same two objects as columnaIzqda and columnaDcha, so changes made
        ' through the list are seen through those variables.
        Dim misColumnas As New List(Of MyBlobs) From {MiColumnaIzqda, MiColumnaDcha}

        Dim columnaIzqda As MyBlobs = misColumnas.First
        Dim columnaDcha As MyBlobs = misColumnas.Last

        ' The first border check runs with the default one-pixel thickness because the real
        ' thickness is only measured after the cleanup below.
        EliminarBlobsNoDelimitados(preparedImage, grosorMedioLineasDivisorias, grosorMaximoLineasDivisorias, misColumnas)

        ' Nested blobs are removed before the distance filter and thickness measurement, so they
        ' cannot distort the centre or the gap statistics.
        Me.EliminarSolapados(misColumnas)

        Me.FiltrarPorDistancias(misColumnas)

        ' Measured after cleanup so that the gaps come from real neighbouring boxes. The results
        ' widen every later edge search.
        Me.CalcularGrosorLineasDivisorias(misColumnas, grosorMedioLineasDivisorias, grosorMaximoLineasDivisorias)

        Me.Verificar_Añadir_PrimeraCasilla(preparedImage, misColumnas, toleranciaAlineacionHorizontal, grosorMedioLineasDivisorias, grosorMaximoLineasDivisorias)

        ' The left column is completed first and then serves as the row reference for the right
        ' column, whose completion uses the updated left column.
        Me.AutocompletarColumna(preparedImage, columnaIzqda, modelo.Casillas.NumCasillasColumnaIzqda, grosorMedioLineasDivisorias, grosorMaximoLineasDivisorias, columnaDcha)
        Me.AutocompletarColumna(preparedImage, columnaDcha, modelo.Casillas.NumCasillasColumnaDcha, grosorMedioLineasDivisorias, grosorMaximoLineasDivisorias, columnaIzqda)

        Me.Detectar_y_Corregir_Desplazamiento(preparedImage, misColumnas, grosorMedioLineasDivisorias, grosorMaximoLineasDivisorias)

        ' Surplus boxes are removed from the bottom, since the box with the largest Top goes
        ' first, until the count matches the model.
        Do While (columnaIzqda.Count > modelo.Casillas.NumCasillasColumnaIzqda)
            Dim BlobTop As MyBlob
            BlobTop = columnaIzqda.OrderByDescending(Function(f) f.Rectangle.Top).First
            columnaIzqda.Remove(BlobTop)
        Loop

        Do While (columnaDcha.Count > modelo.Casillas.NumCasillasColumnaDcha)
            Dim BlobTop As MyBlob
            BlobTop = columnaDcha.OrderByDescending(Function(f) f.Rectangle.Top).First
            columnaDcha.Remove(BlobTop)
        Loop

        ' Equalising can replace rectangles, so the border check runs again. That check can drop
        ' boxes, which is why the exact counts are tested afterwards.
        HomogeneizarTamaños(preparedImage, columnaIzqda, columnaDcha, grosorMedioLineasDivisorias, grosorMaximoLineasDivisorias)
        EliminarBlobsNoDelimitados(preparedImage, grosorMedioLineasDivisorias, grosorMaximoLineasDivisorias, misColumnas)

        If columnaIzqda.Count <> modelo.Casillas.NumCasillasColumnaIzqda Then
            _lastErrorMessage = String.Format("La columna izquierda no tiene suficientes casillas. El modelo define {0} pero sólo se han detectado {1}", modelo.Casillas.NumCasillasColumnaIzqda, columnaIzqda.Count)
            Return False
        End If

        If columnaDcha.Count <> modelo.Casillas.NumCasillasColumnaDcha Then
            _lastErrorMessage = String.Format("La columna derecha no tiene suficientes casillas. El modelo define {0} pero sólo se han detectado {1}", modelo.Casillas.NumCasillasColumnaDcha, columnaDcha.Count)
            Return False
        End If

        ' Fill is recomputed from the final rectangles, because replaced or extrapolated blobs
        ' carry no valid fill of their own.
        Me.RecalcularFullness(preparedImage, misColumnas)

        FillCasillasFromBlobs(modelo, misColumnas)


        Return True

    End Function

    ''' <summary>
    ''' For each blob, every other blob whose rectangle contains its rectangle centre is removed
    ''' together with it. A nested pair therefore disappears completely instead of keeping either
    ''' box. Iterating a ToList snapshot allows removal from the column during the loop.
    ''' </summary>
    Private Shared Sub EliminarSolapados(ByVal columnas As List(Of MyBlobs))

        For Each ColumnaActiva In columnas

            For Each bActivo As MyBlob In ColumnaActiva.ToList

                Dim bHijo As MyBlob
                ' Repeats until no remaining blob contains the active blob's centre, so several
                ' containers of the same centre are all removed.
                Do While True

                    bHijo = ColumnaActiva.FirstOrDefault(Function(f) _
                                                             f IsNot bActivo AndAlso f.Rectangle.Contains(bActivo.CentroRectangulo.X, bActivo.CentroRectangulo.Y))

                    If bHijo Is Nothing Then Exit Do
                    If ColumnaActiva.Contains(bActivo) Then ColumnaActiva.Remove(bActivo)
                    If ColumnaActiva.Contains(bHijo) Then ColumnaActiva.Remove(bHijo)

                Loop

            Next

        Next

    End Sub

    ''' <summary>
    ''' Computes the barcode search rectangle from millimetre offsets relative to the first left box
    ''' and stores it in Localizacion.Rectangulo for _DoOMR_BarCode. It can then replace it by the
    ''' smallest blob containing it, or by a region below the boxes. Always returns True. The only
    ''' failure is the exception when the first row has no left box.
    ''' </summary>
    Protected Function CalculateBarCodeInitialRectangle(ByVal preparedImage As UnmanagedImage, ByVal blobs As Blob(), ByVal horizontalresolution As Integer, ByVal verticalResolution As Integer, ByVal modelo As Acuses.AcuseRecibo) As Boolean

        'Si no definimos el tipo de codigo de barra se hace OMR de las casillas nd debe ser definido 
        If modelo.CodigoBarras.TiposEsperados.Count = 0 Then Return True

        With modelo.CodigoBarras.Localizacion

            ' With General at 300 dpi: startX ≈ -354 px, startY ≈ 354 px, width ≈ 1299 px and
            ' height ≈ 472 px. The Doubles are rounded when the Rectangle is built below.
            Dim startX As Double = horizontalresolution * .DesplazamientoHorizontalCodigoBarras_mm / 25.4
            Dim startY As Double = verticalResolution * .DesplazamientoVerticalCodigoBarras_mm / 25.4
            Dim width As Double = horizontalresolution * .AnchuraCodigoBarras_mm / 25.4
            Dim height As Double = verticalResolution * .AlturaCodigoBarras_mm / 25.4

            Dim casillaDeRef As Casilla = modelo.Casillas.Filas.First.CasillaIzqda
            If casillaDeRef Is Nothing Then Throw New Exception("Unexpected exception: Can't find blob for left rectangle in first row")

            Dim initialRectangle As New Rectangle(casillaDeRef.Rectangulo.X + startX, _
                                                  casillaDeRef.Rectangulo.Top + startY, _
                                                  width, _
                                                  height)

            If Not .BuscarMinimoBlobContenedor Then
                .Rectangulo = initialRectangle
            Else

                ' Picks the smallest-area blob whose rectangle fully contains the offset
                ' rectangle, so a small offset area grows to the printed frame around the barcode.
                Dim blobContenedor As Blob = _
                        (From blob As Blob In blobs Where blob.Rectangle.Contains(initialRectangle) Order By blob.Area).FirstOrDefault

                If blobContenedor IsNot Nothing Then
                    .Rectangulo = blobContenedor.Rectangle
                Else
                    ' The fallback region starts at the horizontal middle of the page and one
                    ' average row gap below the lowest left box, and it runs to the right and
                    ' bottom edges.
                    If modelo.CodigoBarras.DebajoDeCasillas Then

                        Dim BottomMax As Integer = modelo.Casillas.Filas.Max(Function(f As Fila) As Integer
                                                                                 Return f.CasillaIzqda.Rectangulo.Bottom
                                                                             End Function)
                        Dim rowSpacing As Integer = 0
                        For i As Integer = 0 To modelo.Casillas.Filas.Count - 2
                            rowSpacing += modelo.Casillas.Filas(i + 1).CasillaIzqda.Rectangulo.Top - _
                                modelo.Casillas.Filas(i).CasillaIzqda.Rectangulo.Bottom
                        Next
                        rowSpacing = rowSpacing / (modelo.Casillas.Filas.Count - 1)

                        ' Example: for an image 2480 px wide the region starts at x 1240 and is
                        ' 1239 px wide, so it stays inside the image.
                        Dim rectLeft As Integer = preparedImage.Width \ 2
                        Dim rectTop As Integer = BottomMax + rowSpacing + 1

                        .Rectangulo = New Rectangle(rectLeft, _
                                                    rectTop, _
                                                    preparedImage.Width - rectLeft - 1, _
                                                    preparedImage.Height - rectTop - 1)

                    Else
                        .Rectangulo = initialRectangle
                    End If
                End If
            End If

        End With

        ' Clears any value left by a previous run before the barcode readers fill it.
        modelo.CodigoBarras.Valor = String.Empty

        Return True

    End Function

    ''' <summary>
    ''' Moves every box whose Left or Width differs from the column norm onto the mean Left and the
    ''' trimmed mean width computed by UtlEstadist.MediaConDescartes. The change is kept only if
    ''' that rectangle tests black or the edge search finds a real frame there. Boxes that cannot be
    ''' confirmed keep their original rectangle.
    ''' </summary>
    Private Sub HomogeneizarTamaños(ByVal preparedImage As UnmanagedImage, ByVal columnaIzqda As MyBlobs, ByVal columnaDcha As MyBlobs, ByVal grosorMedioLineasDivisorias As Single, ByVal grosorMaximoLineasDivisorias As Single)

        ' Verificar que todos los blobs mantengan el mismo rectangulo
        For Each Columna In {columnaIzqda, columnaDcha}
            Dim Left As Integer = CInt(Columna.Average(Function(f) f.Rectangle.Left))
            Dim Width As Integer = UtlEstadist.MediaConDescartes(Columna.Select(Function(f As MyBlob) f.Rectangle.Width).ToArray, 2)
            For i As Integer = 0 To Columna.Count - 1
                Dim blob As MyBlob = Columna(i)
                ' Boxes already at the mean position and width are kept unchanged.
                If blob.Rectangle.Left = Left AndAlso blob.Rectangle.Width = Width Then Continue For

                ' Tratar de localizar el rectangulo desde el centro de la casilla
                Dim candidateRectangle As Rectangle = New Rectangle(Left, blob.Rectangle.Top, Width, blob.Rectangle.Height)
                Dim found As Boolean = False
                ' Unlike the other checks, this tests the candidate rectangle itself rather than a
                ' one-pixel larger outline.
                If Me._shapesHelper.CheckRectanguloNegro(preparedImage, candidateRectangle) Then
                    found = True
                Else

                    Dim center As New IntPoint(candidateRectangle.Left + candidateRectangle.Width \ 2, candidateRectangle.Top + candidateRectangle.Height \ 2)
                    Dim foundRectangle As Rectangle? = Me.FindRectangleInEdgeRanges(preparedImage, center, Columna, grosorMedioLineasDivisorias, grosorMaximoLineasDivisorias)

                    If foundRectangle.HasValue Then
                        ' FindRectangleInEdgeRanges returns the outline; shrinking it by one pixel per side
                        ' gives an interior rectangle like those from BlobCounter.
                        candidateRectangle = New Rectangle(foundRectangle.Value.Left + 1, foundRectangle.Value.Top + 1, foundRectangle.Value.Width - 2, foundRectangle.Value.Height - 2)
                        found = True
                    End If
                End If

                If found Then
                    Dim newBlob As New MyBlob(candidateRectangle)
                    ' Inserting at i pushes the old blob to i + 1, and Remove then deletes it, so
                    ' the new blob takes the same index and the loop counter stays valid.
                    Columna.Insert(i, newBlob)
                    Columna.Remove(blob)
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' A blob counts as delimited when the outline one pixel outside its interior rectangle passes
    ''' CheckRectanguloNegro. Otherwise FindRectangleInEdgeRanges searches around its centre, and if that also
    ''' fails the box leaves the column.
    ''' </summary>
    Private Sub EliminarBlobsNoDelimitados(ByVal preparedImage As UnmanagedImage, ByVal grosorMedioLineasDivisorias As Single, ByVal grosorMaximoLineasDivisorias As Single, ByVal columnas As List(Of MyBlobs))

        For Each Columna In columnas

            For Each blob As MyBlob In Columna.ToList

                ' The outline one pixel outside the interior rectangle is tested because
                ' BlobCounter rectangles cover the white interior inside the printed line.
                If Me._shapesHelper.CheckRectanguloNegro(preparedImage, blob.Rectangle.Left - 1, blob.Rectangle.Top - 1, _
                                       New Size(blob.Rectangle.Width + 2, blob.Rectangle.Height + 2)) Then
                    blob.BordesDetectados = True
                Else
                    Dim candidateRectangle As Rectangle? = Me.FindRectangleInEdgeRanges(preparedImage, blob.CentroRectangulo, Columna, grosorMedioLineasDivisorias, grosorMaximoLineasDivisorias)
                    If candidateRectangle.HasValue Then
                        ' A changed rectangle gets ID 0, which FillCasillaFromBlob turns into
                        ' Calculada = True.
                        If Not blob.Rectangle.Equals(candidateRectangle) Then
                            blob.Rectangle = candidateRectangle.Value
                            blob.ID = 0
                        End If
                        blob.BordesDetectados = True
                    Else
                        blob.BordesDetectados = False
                        ' Removal from the column is fine here because the loop runs over a ToList
                        ' snapshot.
                        Columna.Remove(blob)
                    End If
                End If

            Next

        Next

    End Sub

    ''' <summary>
    ''' Locates each loose box by converting its millimetre offset and size to pixels around the
    ''' first left box. It searches near that point with FindRectangleInEdgeRanges and then
    ''' FindRectangleFromCenter, computes its fill and copies the result into the box. The first box
    ''' that cannot be found stops the method with an error naming its type.
    ''' </summary>
    Protected Function _DoOMR_CasillasSueltas(ByVal preparedImage As UnmanagedImage, ByVal blobs As Blob(), ByVal horizontalresolution As Integer, ByVal verticalResolution As Integer, ByVal grosorMedioLineasDivisorias As Integer, ByVal grosorMaximoLineaDivisoria As Integer, ByVal modelo As Acuses.AcuseRecibo) As Boolean

        For Each Casilla In modelo.Casillas.CasillasSueltas

            ' Reset first so a box from a previous run does not keep a stale flag if this run
            ' fails before reaching it.
            Casilla.BordesDetectados = False

            Dim DeltaX As Double = horizontalresolution * Casilla.DesplazamientoX / 25.4
            Dim DeltaY As Double = verticalResolution * Casilla.DesplazamientoY / 25.4
            Dim CasillaWidth As Double = horizontalresolution * Casilla.AnchoCasilla / 25.4
            Dim CasillaHeigh As Double = verticalResolution * Casilla.AltoCasilla / 25.4

            Dim CasillaDeRef As Casilla = modelo.Casillas.Filas.First.CasillaIzqda
            If CasillaDeRef Is Nothing Then
                _lastErrorMessage = "No se ha lozalizado la primera casilla de la columna izquierda"
                Return False
            End If

            ' The expected centre is the reference box's corner plus half the expected box size
            ' plus the offset. This matches the model values, which are measured from the
            ' reference box's left and top edges.
            Dim centroCasilla As New AForge.Point(CasillaDeRef.Rectangulo.Left + CasillaWidth / 2 + DeltaX, CasillaDeRef.Rectangulo.Top + CasillaHeigh / 2 + DeltaY)

            Dim candidateRectangle As Rectangle? = Nothing
            ' FindRectangleInEdgeRanges lets each edge move only two line thicknesses; the wider and slower
            ' FindRectangleFromCenter is the fallback. The thickness parameters are Integer here, so the
            ' measured Single values arrive rounded.
            candidateRectangle = Me.FindRectangleInEdgeRanges(preparedImage, centroCasilla, New Size(CasillaWidth, CasillaHeigh), grosorMedioLineasDivisorias, grosorMaximoLineaDivisoria)
            If Not candidateRectangle.HasValue Then
                candidateRectangle = Me.FindRectangleFromCenter(preparedImage, centroCasilla, New Size(CasillaWidth, CasillaHeigh), grosorMedioLineasDivisorias, grosorMaximoLineaDivisoria)
            End If

            If candidateRectangle.HasValue Then
                ' Boxes found here are treated as framed, and their fill is computed immediately
                ' because they are not part of the column lists handled by RecalcularFullness.
                Dim blob As New MyBlob(candidateRectangle.Value)
                blob.BordesDetectados = True
                RecalcularFullness(preparedImage, blob)
                FillCasillaFromBlob(Casilla, blob)
            Else
                _lastErrorMessage = "No se ha podido localizar el recuadro de la casilla " & Casilla.TipoCasilla & " " & modelo.GetCasillaTypeDescription(Casilla.TipoCasilla)
                Return False
            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' Derives a search range for each edge from the column's own boxes: the horizontal edges span
    ''' the column's extreme Left and Right values, and the vertical edges span the centre plus or
    ''' minus half the smallest and largest heights. Each range is widened by the maximum line
    ''' thickness plus half the mean thickness.
    ''' </summary>
    Private Function FindRectangleInEdgeRanges(ByVal preparedImage As UnmanagedImage, ByVal center As AForge.IntPoint, ByVal columna As MyBlobs, ByVal grosorMedioLineasDivisorias As Single, ByVal grosorMaximoLineasDivisorias As Single) As Rectangle?

        Dim grosorLineaDivisoria As Single = grosorMedioLineasDivisorias / 2
        ' Example: lefts from 100 to 104, a maximum thickness of 3 and a mean of 2 give a Left
        ' range from 96 to 108, so 13 positions.
        Dim startLeft As Single = columna.Min(Function(f) f.Rectangle.Left) - grosorMaximoLineasDivisorias - grosorLineaDivisoria
        Dim stopLeft As Single = columna.Max(Function(f) f.Rectangle.Left) + grosorMaximoLineasDivisorias + grosorLineaDivisoria
        Dim startRight As Single = columna.Min(Function(f) f.Rectangle.Right - 1) - grosorMaximoLineasDivisorias - grosorLineaDivisoria
        Dim stopRight As Single = columna.Max(Function(f) f.Rectangle.Right - 1) + grosorMaximoLineasDivisorias + grosorLineaDivisoria
        ' Example: centre Y 500 and heights from 40 to 44 with the same thicknesses give a Top
        ' range from 474 to 484.
        Dim startTop As Double = center.Y - columna.Max(Function(f) f.Rectangle.Height) / 2 - grosorMaximoLineasDivisorias - grosorLineaDivisoria
        Dim stopTop As Double = center.Y - columna.Min(Function(f) f.Rectangle.Height) / 2 + grosorMaximoLineasDivisorias + grosorLineaDivisoria
        Dim startBottom As Double = center.Y + columna.Min(Function(f) f.Rectangle.Height) / 2 - 1 - grosorMaximoLineasDivisorias - grosorLineaDivisoria
        Dim stopBottom As Double = center.Y + columna.Max(Function(f) f.Rectangle.Height) / 2 - 1 + grosorMaximoLineasDivisorias + grosorLineaDivisoria

        ' The Single and Double bounds are rounded into the Integer parameters of the core search.
        Return Me.FindRectangleInEdgeRanges(preparedImage, startLeft, stopLeft, _
                              startTop, stopTop, _
                              startRight, stopRight, _
                              startBottom, stopBottom, grosorMedioLineasDivisorias, grosorMaximoLineasDivisorias)

    End Function

    ''' <summary>
    ''' Search ranges for a box of known expected size: each edge may move two maximum line
    ''' thicknesses either way from its expected position. Integer division halves the size, so odd
    ''' sizes lose half a pixel.
    ''' </summary>
    Private Function FindRectangleInEdgeRanges(ByVal preparedImage As UnmanagedImage, ByVal centroCasilla As AForge.IntPoint, ByVal expectedSize As System.Drawing.Size, ByVal grosorMedioLineasDivisorias As Single, ByVal grosorMaximoLineaDivisoria As Single) As Rectangle?

        ' Example: centre X 600, width 55 and maximum thickness 3 give a Left range of 567 to 579
        ' and a Right range of 621 to 633.
        Dim startLeft As Single = centroCasilla.X - expectedSize.Width \ 2 - 2 * grosorMaximoLineaDivisoria
        Dim stopLeft As Single = centroCasilla.X - expectedSize.Width \ 2 + 2 * grosorMaximoLineaDivisoria
        Dim startTop As Single = centroCasilla.Y - expectedSize.Height \ 2 - 2 * grosorMaximoLineaDivisoria
        Dim stopTop As Single = centroCasilla.Y - expectedSize.Height \ 2 + 2 * grosorMaximoLineaDivisoria
        Dim startRight As Integer = centroCasilla.X + expectedSize.Width \ 2 - 2 * grosorMaximoLineaDivisoria
        Dim stopRight As Integer = centroCasilla.X + expectedSize.Width \ 2 + 2 * grosorMaximoLineaDivisoria
        Dim startBottom As Integer = centroCasilla.Y + expectedSize.Height \ 2 - 2 * grosorMaximoLineaDivisoria
        Dim stopBottom As Integer = centroCasilla.Y + expectedSize.Height \ 2 + 2 * grosorMaximoLineaDivisoria

        Return Me.FindRectangleInEdgeRanges(preparedImage, CInt(startLeft), CInt(stopLeft), _
                              CInt(startTop), CInt(stopTop), _
                              startRight, stopRight, _
                              startBottom, stopBottom, grosorMedioLineasDivisorias, grosorMaximoLineaDivisoria)

    End Function

    ''' <summary>
    ''' Tests every combination of the four edge ranges and keeps outlines that pass
    ''' CheckRectanguloNegro. It prefers the largest outline whose one-pixel-inner lines are not
    ''' fully black, that is, the innermost ring of a printed frame. It returns the outline itself,
    ''' so callers shrink it by one pixel for the interior. The cost is the product of the four
    ''' range lengths: 13 per edge means 28561 checks.
    ''' </summary>
    Protected Function FindRectangleInEdgeRanges(ByVal preparedImage As UnmanagedImage, ByVal startLeft As Integer, ByVal stopLeft As Integer, ByVal startTop As Integer, ByVal stopTop As Integer, ByVal startRight As Integer, ByVal stopRight As Integer, ByVal startBottom As Integer, ByVal stopBottom As Integer, ByVal grosorMedioLineasDivisorias As Single, ByVal grosorMaximoLineasDivisorias As Single) As Rectangle?

        Dim detectedRectangle As Rectangle? = Nothing
        Dim detectedBiggestRectangle As Rectangle? = Nothing
        For xLeft As Integer = startLeft To stopLeft
            For yTop As Integer = startTop To stopTop
                For xRight As Integer = startRight To stopRight
                    For yBottom As Integer = startBottom To stopBottom
                        Dim RectanguloDetectado As New Rectangle(xLeft, yTop, xRight - xLeft + 1, yBottom - yTop + 1)
                        Dim RectanguloInterior As New Rectangle(RectanguloDetectado.Left + 1, RectanguloDetectado.Top + 1, RectanguloDetectado.Width - 2, RectanguloDetectado.Height - 2)

                        If Me._shapesHelper.CheckRectanguloNegro(preparedImage, RectanguloDetectado) Then

                            ' Tracks the largest outline regardless of the inner-line test. It is
                            ' used only when no outline passes that test.
                            If (Not detectedBiggestRectangle.HasValue OrElse detectedBiggestRectangle.Value.Width * detectedBiggestRectangle.Value.Height < RectanguloDetectado.Width * RectanguloDetectado.Height) Then detectedBiggestRectangle = RectanguloDetectado

                            ' Each test looks at the line one pixel inside an edge. If that line
                            ' is also fully black, the frame is thicker than this outline and a
                            ' tighter rectangle should exist.
                            If Not Me._shapesHelper.CheckSegmentoNegro(preparedImage, RectanguloInterior.Left, RectanguloDetectado.Top, RectanguloInterior.Left, RectanguloDetectado.Bottom - 1) AndAlso _
                               Not Me._shapesHelper.CheckSegmentoNegro(preparedImage, RectanguloDetectado.Left, RectanguloInterior.Top, RectanguloDetectado.Right - 1, RectanguloInterior.Top) AndAlso _
                               Not Me._shapesHelper.CheckSegmentoNegro(preparedImage, RectanguloInterior.Right - 1, RectanguloDetectado.Top, RectanguloInterior.Right - 1, RectanguloDetectado.Bottom - 1) AndAlso _
                               Not Me._shapesHelper.CheckSegmentoNegro(preparedImage, RectanguloDetectado.Left, RectanguloInterior.Bottom - 1, RectanguloDetectado.Right - 1, RectanguloInterior.Bottom - 1) Then
                                If detectedRectangle Is Nothing OrElse detectedRectangle.Value.Width * detectedRectangle.Value.Height < RectanguloDetectado.Width * RectanguloDetectado.Height Then
                                    detectedRectangle = RectanguloDetectado
                                End If
                            End If
                        End If
                    Next
                Next

            Next
        Next

        ' Fallback: the largest black outline is shrunk by 1 up to the mean line thickness. The
        ' last shrink that still tests black wins, which approximates the inner edge of a thick
        ' frame. A mean below 1 gives no iterations and returns Nothing.
        If detectedRectangle Is Nothing And detectedBiggestRectangle IsNot Nothing Then
            For nu As Single = 1 To grosorMedioLineasDivisorias
                Dim cropRectangle As New Rectangle(detectedBiggestRectangle.Value.Left + nu, detectedBiggestRectangle.Value.Top + nu, detectedBiggestRectangle.Value.Width - 2 * nu, detectedBiggestRectangle.Value.Height - 2 * nu)
                If Me._shapesHelper.CheckRectanguloNegro(preparedImage, cropRectangle) Then detectedRectangle = cropRectangle
            Next
        End If


        Return detectedRectangle

    End Function

    ' --------------------------------------------------------------------------------------------------


    Private Function FindRectangleFromCenter(ByVal preparedImage As UnmanagedImage, ByVal center As AForge.IntPoint, ByVal columna As MyBlobs, ByVal grosorMedioLineasDivisorias As Single, ByVal grosorMaximoLineasDivisorias As Single) As Rectangle?

        ' Expected size is the column's largest box plus one maximum and one half mean line
        ' thickness, so the search allows for the frame around the interior.
        Dim grosorLineaDivisoria As Single = grosorMedioLineasDivisorias / 2
        Dim expectedWidth As Single = columna.Max(Function(f) f.Rectangle.Width) + grosorMaximoLineasDivisorias + grosorLineaDivisoria
        Dim expectedHeigth As Single = columna.Max(Function(f) f.Rectangle.Height) + grosorMaximoLineasDivisorias + grosorLineaDivisoria

        Return Me.FindRectangleFromCenter(preparedImage, center, New System.Drawing.Size(expectedWidth, expectedHeigth), grosorMedioLineasDivisorias, grosorMaximoLineasDivisorias)

    End Function

    ''' <summary>
    ''' Fallback search that grows outwards from the centre. Each edge may move up to expectedSize
    ''' plus the maximum line thickness away from the centre, clamped to the image. Every
    ''' combination is tried, so this is far heavier than FindRectangleInEdgeRanges: a 55 px wide box explores
    ''' nearly 60 positions per horizontal edge.
    ''' </summary>
    Protected Function FindRectangleFromCenter(ByVal preparedImage As UnmanagedImage, ByVal center As AForge.IntPoint, ByVal expectedSize As System.Drawing.Size, ByVal grosorMedioLineaDivisoria As Single, ByVal grosorMaximoLineaDivisoria As Single) As Rectangle?

        ' Each edge may move at most the expected size plus the maximum thickness from the centre,
        ' clamped to the image bounds.
        Dim startLeft As Single = System.Math.Max(0, center.X - expectedSize.Width - grosorMaximoLineaDivisoria)
        Dim stopRight As Single = System.Math.Min(preparedImage.Width - 1, center.X + expectedSize.Width + grosorMaximoLineaDivisoria)
        Dim startTop As Single = System.Math.Max(0, center.Y - expectedSize.Height - grosorMaximoLineaDivisoria)
        Dim stopBottom As Single = System.Math.Min(preparedImage.Height - 1, center.Y + expectedSize.Height + grosorMaximoLineaDivisoria)

        Dim expectedArea As Integer = expectedSize.Width * expectedSize.Height
        Dim candidateRectangle As Rectangle? = Nothing
        Dim candidateRectangleDistance As Integer

        ' The loops start one pixel from the centre and step outward, so small rectangles around
        ' the centre are tried first. The best candidate is the one whose area is closest to the
        ' expected area.
        For xLeft As Single = System.Math.Max(0, center.X - 1) To startLeft Step -1
            For xRight As Single = System.Math.Min(preparedImage.Width - 1, center.X + 1) To stopRight
                For yTop As Single = System.Math.Max(0, center.Y - 1) To startTop Step -1
                    For yBottom As Single = System.Math.Min(preparedImage.Height - 1, center.Y + 1) To stopBottom
                        If Me._shapesHelper.CheckRectanguloNegro(preparedImage, xLeft, yTop, xRight, yBottom) Then

                            Dim newRectangle As New Rectangle(xLeft, yTop, xRight - xLeft + 1, yBottom - yTop + 1)
                            Dim newCandidateRectangleDistance As Integer = System.Math.Abs(expectedArea - newRectangle.GetArea)
                            If Not candidateRectangle.HasValue OrElse newCandidateRectangleDistance < candidateRectangleDistance Then
                                candidateRectangle = newRectangle
                                candidateRectangleDistance = newCandidateRectangleDistance
                            End If

                        End If
                    Next
                Next
            Next
        Next

        ' The chosen rectangle is tightened by moving each edge inward while the outline still
        ' tests black. This drops neighbouring frames that a larger outline had absorbed.
        If candidateRectangle IsNot Nothing Then
            ' Ajustar la posicion del rectangulo encontrado tratando de eliminar los blobs hermanos que pueda haber
            Dim left As Integer = candidateRectangle.Value.Left
            Dim right As Integer = candidateRectangle.Value.Right - 1
            Dim top As Integer = candidateRectangle.Value.Top
            Dim bottom As Integer = candidateRectangle.Value.Bottom - 1

            Do While Me._shapesHelper.CheckRectanguloNegro(preparedImage, left + 1, top, right, bottom)
                left += 1
            Loop
            Do While Me._shapesHelper.CheckRectanguloNegro(preparedImage, left, top + 1, right, bottom)
                top += 1
            Loop
            Do While Me._shapesHelper.CheckRectanguloNegro(preparedImage, left, top, right - 1, bottom)
                right -= 1
            Loop
            Do While Me._shapesHelper.CheckRectanguloNegro(preparedImage, left, top, right, bottom - 1)
                bottom -= 1
            Loop

            ' Tightening can collapse an edge past its opposite one, and such a result is
            ' rejected.
            Dim NewWidth As Int32 = right - left + 1
            Dim NewHeigth As Int32 = bottom - top + 1
            If NewWidth < 1 Or NewHeigth < 1 Then
                Return New Rectangle?
            End If

            Dim RectanguloResultante = New Rectangle(left, top, right - left + 1, bottom - top + 1)
            ' The result is accepted only within 75% to 125% of the expected area. With an
            ' expected 55 x 46 (2530 px²), a 50 x 44 box gives 0.87 and is accepted, while 40 x 40
            ' gives 0.63 and is rejected.
            Dim diff As Double = RectanguloResultante.Width * RectanguloResultante.Height / expectedArea
            If diff >= 0.75 And diff <= 1.25 Then
                Return New Rectangle(left, top, right - left + 1, bottom - top + 1)
            End If

        End If

        Return New Rectangle?

    End Function

    ''' <summary>
    ''' Moves the bottom edge down to maxBottom one row at a time. lastRectangle is updated whenever
    ''' the outline becomes black at the next row after a position where it was not, so it ends at
    ''' the lowest such closing row.
    ''' </summary>
    Private Sub ExtenderRectanguloNegroToBottom(ByVal preparedImage As UnmanagedImage, ByRef lastRectangle As Rectangle, ByVal maxBottom As Integer)

        Dim startTop As Integer = lastRectangle.Top
        Dim startLeft As Integer = lastRectangle.Left
        Dim stopRight As Integer = lastRectangle.Right - 1
        Dim stopBottom As Integer = lastRectangle.Bottom - 1
        Do While stopBottom <= maxBottom
            If Not Me._shapesHelper.CheckRectanguloNegro(preparedImage, startLeft, startTop, stopRight, stopBottom + 1) Then
                stopBottom += 1

            ElseIf Me._shapesHelper.CheckRectanguloNegro(preparedImage, startLeft, startTop, stopRight, stopBottom) Then
                stopBottom += 1
            Else
                stopBottom += 1
                Dim newSize As New Size(lastRectangle.Width, stopBottom - startTop + 1)
                lastRectangle = New Rectangle(New System.Drawing.Point(startLeft, startTop), newSize)
            End If
        Loop

    End Sub

    ''' <summary>
    ''' Mirror of the bottom extension: the top edge moves up to minTop, and lastRectangle is
    ''' updated whenever the outline becomes black one row higher than a non-black position.
    ''' </summary>
    Private Sub ExtenderRectanguloNegroToTop(ByVal preparedImage As UnmanagedImage, ByRef lastRectangle As Rectangle, ByVal minTop As Integer)

        Dim startTop As Integer = lastRectangle.Top
        Dim startLeft As Integer = lastRectangle.Left
        Dim stopRight As Integer = lastRectangle.Right - 1
        Dim stopBottom As Integer = lastRectangle.Bottom - 1
        Do While startTop >= minTop
            If Not Me._shapesHelper.CheckRectanguloNegro(preparedImage, startLeft, startTop - 1, stopRight, stopBottom) Then
                startTop -= 1

            ElseIf Me._shapesHelper.CheckRectanguloNegro(preparedImage, startLeft, startTop, stopRight, stopBottom) Then
                startTop -= 1
            Else
                startTop -= 1
                Dim newSize As New Size(lastRectangle.Width, stopBottom - startTop + 1)
                lastRectangle = New Rectangle(New System.Drawing.Point(startLeft, startTop), newSize)
            End If
        Loop

    End Sub

    ''' <summary>
    ''' Extends the right edge toward maxRight in the same way and updates only the width, keeping
    ''' the original location.
    ''' </summary>
    Private Sub ExtenderRectanguloNegroToRight(ByVal preparedImage As UnmanagedImage, ByRef lastRectangle As Rectangle, ByVal maxRight As Integer)

        Dim startTop As Integer = lastRectangle.Top
        Dim startLeft As Integer = lastRectangle.Left
        Dim stopRight As Integer = lastRectangle.Right - 1
        Dim stopBottom As Integer = lastRectangle.Bottom - 1
        Do While stopRight <= maxRight
            If Not Me._shapesHelper.CheckRectanguloNegro(preparedImage, startLeft, startTop, stopRight + 1, stopBottom - 1) Then
                stopRight += 1

            ElseIf Me._shapesHelper.CheckRectanguloNegro(preparedImage, startLeft, startTop, stopRight, stopBottom) Then
                stopRight += 1
            Else
                stopRight += 1
                Dim newSize As New Size(stopRight - startLeft + 1, lastRectangle.Height)
                lastRectangle = New Rectangle(lastRectangle.Location, newSize)
            End If
        Loop

    End Sub

    ''' <summary>
    ''' Extends the left edge toward minLeft in the same way, updating both X and width while
    ''' keeping the top.
    ''' </summary>
    Private Sub ExtenderRectanguloNegroToLeft(ByVal preparedImage As UnmanagedImage, ByRef lastRectangle As Rectangle, ByVal minLeft As Integer)

        Dim startTop As Integer = lastRectangle.Top
        Dim startLeft As Integer = lastRectangle.Left
        Dim stopRight As Integer = lastRectangle.Right - 1
        Dim stopBottom As Integer = lastRectangle.Bottom - 1
        Do While startLeft >= minLeft
            If Not Me._shapesHelper.CheckRectanguloNegro(preparedImage, startLeft - 1, startTop, stopRight, stopBottom) Then
                startLeft -= 1

            ElseIf Me._shapesHelper.CheckRectanguloNegro(preparedImage, startLeft, startTop, stopRight, stopBottom) Then
                startLeft -= 1
            Else
                startLeft -= 1
                Dim newSize As New Size(stopRight - startLeft + 1, lastRectangle.Height)
                lastRectangle = New Rectangle(New System.Drawing.Point(startLeft, startTop), newSize)
            End If
        Loop

    End Sub

    ''' <summary>
    ''' Tries AForge's direct conversion first. If AForge rejects the bitmap, typically because of
    ''' its pixel format, the bitmap is converted through a 24 bpp RGB copy that keeps the original
    ''' resolution.
    ''' </summary>
    Public Function BitmapToUnmanagedImage(ByVal bmp As Bitmap) As AForge.Imaging.UnmanagedImage
        Dim originalImage As AForge.Imaging.UnmanagedImage = Nothing
        Try
            originalImage = AForge.Imaging.UnmanagedImage.FromManagedImage(bmp)
        Catch ex As Exception
            Using bmpTarget As Bitmap = bmp.Clone(New Rectangle(0, 0, bmp.Width, bmp.Height), PixelFormat.Format24bppRgb)
                bmpTarget.SetResolution(bmp.HorizontalResolution, bmp.VerticalResolution)
                originalImage = AForge.Imaging.UnmanagedImage.FromManagedImage(bmpTarget)
            End Using

        End Try

        Return originalImage

    End Function


    ''' <summary>
    ''' Converts back to GDI+ and changes format only when needed, disposing the intermediate bitmap
    ''' in that case. The caller owns the returned bitmap, which carries the given resolution.
    ''' </summary>
    Private Function UnmanagedImageToBitmap(ByVal img As AForge.Imaging.UnmanagedImage, ByVal horizontalresolution As Integer, ByVal verticalResolution As Integer, ByVal pixelFormat As System.Drawing.Imaging.PixelFormat) As Bitmap

        Dim bmpTarget As Bitmap = Nothing

        Dim bmpInicial As Bitmap = img.ToManagedImage
        If bmpInicial.PixelFormat = pixelFormat Then
            bmpTarget = bmpInicial
        Else
            bmpTarget = bmpInicial.Clone(New Rectangle(0, 0, bmpInicial.Width, bmpInicial.Height), pixelFormat)
            bmpInicial.Dispose()
        End If
        bmpTarget.SetResolution(horizontalresolution, verticalResolution)

        Return bmpTarget

    End Function

    ''' <summary>
    ''' Estimates skew on a thresholded greyscale copy and rotates the original image, not the copy,
    ''' by the opposite angle with a white fill. It always returns a new image that the caller must
    ''' dispose. Angles outside the detector's range raise an ApplicationException with no message.
    ''' </summary>
    Public Function SkewImage(ByVal img As AForge.Imaging.UnmanagedImage) As AForge.Imaging.UnmanagedImage

        Dim image As AForge.Imaging.UnmanagedImage = Nothing
        Using tmpImage = Me.CloneAsGrayScale(img)

            Dim bradley As New BradleyLocalThresholding
            bradley.ApplyInPlace(tmpImage)

            Dim checker As New AForge.Imaging.DocumentSkewChecker
            Dim angle As Double = checker.GetSkewAngle(tmpImage)

            ' process only documents with skew angle in the detectable range
            If (angle < -checker.MaxSkewToDetect) OrElse _
                   (angle > checker.MaxSkewToDetect) Then
                Throw New ApplicationException()
            End If

            ' rotate image if skew angle is more than 0.01 degrees
            If System.Math.Abs(angle) > 0.01 Then
                Dim rotationFilter As New AForge.Imaging.Filters.RotateBilinear(-angle)
                rotationFilter.FillColor = Color.White
                image = rotationFilter.Apply(img)
            Else
                image = img.Clone
            End If

        End Using

        Return image

    End Function

    ''' <summary>
    ''' Produces the binary image used for box detection. It applies the model's number of erosions,
    ''' an opening, conservative smoothing and sharpening on a greyscale copy, then Bradley local
    ''' thresholding into a new image and a final opening. The caller owns the result, and the
    ''' greyscale copy is disposed here.
    ''' </summary>
    Public Function PrepareImage(ByVal img As AForge.Imaging.UnmanagedImage, ByVal numeroErosionesPrevias As Integer, ByVal intersectWithSobel As Boolean) As AForge.Imaging.UnmanagedImage

        Dim tmpImage As UnmanagedImage = Me.CloneAsGrayScale(img)
        Dim erosion3x3 As New Erosion3x3
        For i As Integer = 1 To numeroErosionesPrevias
            erosion3x3.ApplyInPlace(tmpImage)
        Next

        Dim opening As New Opening
        opening.ApplyInPlace(tmpImage)

        Dim conservativeSmoothing As New ConservativeSmoothing
        conservativeSmoothing.ApplyInPlace(tmpImage)

        Dim sharpen As New Sharpen()
        sharpen.ApplyInPlace(tmpImage)

        Dim preparedImage As UnmanagedImage = New BradleyLocalThresholding().Apply(tmpImage)
        opening.ApplyInPlace(preparedImage)

        tmpImage.Dispose()

        Return preparedImage

    End Function

    ''' <summary>
    ''' Three routes to an 8 bpp copy: clone when already 8 bpp, use the BT709 filter when it
    ''' supports the format, and otherwise convert through a managed bitmap. Each route returns a
    ''' new image the caller must dispose.
    ''' </summary>
    Private Function CloneAsGrayScale(ByVal img As UnmanagedImage) As UnmanagedImage

        If img.PixelFormat = PixelFormat.Format8bppIndexed Then
            Return img.Clone
        ElseIf Filters.Grayscale.CommonAlgorithms.BT709.FormatTranslations.ContainsKey(img.PixelFormat) Then
            Return Grayscale.CommonAlgorithms.BT709.Apply(img)
        Else
            Using bmp As Bitmap = img.ToManagedImage
                Using bmpGrayScale As Bitmap = AForge.Imaging.Image.Clone(bmp, PixelFormat.Format8bppIndexed)
                    Return UnmanagedImage.FromManagedImage(bmpGrayScale)
                End Using
            End Using

        End If

    End Function

    ''' <summary>
    ''' Grows a column to the expected count by walking downward. Each existing or newly made box
    ''' predicts the next one a line thickness below it with the column's average size, taking its
    ''' row from the opposite column when a box is there, or else searching near the predicted
    ''' centre. Existing boxes are consumed top-down from ListaNuevos, and new boxes go into that
    ''' list so they can seed the next prediction.
    ''' </summary>
    Friend Sub AutocompletarColumna(ByVal preparedImage As UnmanagedImage, ByVal col As MyBlobs, ByVal numeroEsperadoCasillas As Integer, ByVal grosorMedioLineasDivisorias As Single, ByVal grosorMaximoLineasDivisorias As Integer, ByVal otraColumna As MyBlobs)

        Dim ListaNuevos As List(Of MyBlob) = col.ToList

        Do While col.Count < numeroEsperadoCasillas

            Dim newBlob As MyBlob = Nothing

            If ListaNuevos.Count > 0 Then

                newBlob = ListaNuevos.OrderBy(Function(f) f.Rectangle.Top).First
                If Not col.Contains(newBlob) Then col.Add(newBlob)
                ListaNuevos.Remove(newBlob)

            Else

                ' Once every known box has been used, prediction continues from the lowest box
                ' already in the column.
                newBlob = col.OrderByDescending(Function(f) f.Rectangle.Bottom).First

            End If

            ' Example: a seed whose Bottom is 500 with a line thickness of 3 predicts a box
            ' starting at Y 503 with the column's average width and height.
            Dim newRectangle As New Rectangle(newBlob.Rectangle.Left, _
                                              newBlob.Rectangle.Bottom + grosorMaximoLineasDivisorias, _
                                              CInt(col.AnchuraMedia), _
                                              CInt(col.AlturaMedia))

            ' Comprobar que no exista ya un blob en la posicion calculada
            If ListaNuevos.FirstOrDefault(Function(f) newRectangle.Contains(CInt(f.CenterOfGravity.X), CInt(f.CenterOfGravity.Y))) Is Nothing Then

                ' Buscar en la columna opuesta el blob de la misma fila
                Dim puntoContrapuesto As New System.Drawing.Point(CInt(otraColumna.First.Rectangle.Left + otraColumna.AnchuraMedia / 2), CInt(newBlob.CenterOfGravity.Y + col.AlturaMedia))
                ' The probe point is one average box height below the seed's centre of gravity, at
                ' the centre of the opposite column, so it lands on the counterpart of the
                ' predicted row.
                Dim contrapuesto As MyBlob = otraColumna.FirstOrDefault(Function(f) f.Rectangle.Contains(puntoContrapuesto))

                If contrapuesto IsNot Nothing Then
                    'Verificar que no haya solapamientos
                    newRectangle = New Rectangle(newBlob.Rectangle.Left - 1, contrapuesto.Rectangle.Top - 1, newBlob.Rectangle.Width + 2, contrapuesto.Rectangle.Height + 2)
                    ' The rectangle is one pixel larger than an interior on every side. If that
                    ' outline passes CheckRectanguloNegro the interior is used; otherwise
                    ' FindRectangleInEdgeRanges searches around its centre.
                    If Me._shapesHelper.CheckRectanguloNegro(preparedImage, newRectangle) Then
                        ' The interior is used, and it takes its Top and Height from the opposite
                        ' box so both columns stay on the same row.
                        newRectangle = New Rectangle(newRectangle.Left + 1, newRectangle.Top + 1, newRectangle.Width - 2, newRectangle.Height - 2)
                    Else
                        ' Tratar de localizar el rectangulo desde el centro de la casilla
                        Dim center As New IntPoint(newRectangle.Left + newRectangle.Width \ 2, newRectangle.Top + newRectangle.Height \ 2)
                        Dim foundRectangle As Rectangle? = Me.FindRectangleInEdgeRanges(preparedImage, center, col, grosorMedioLineasDivisorias, grosorMaximoLineasDivisorias)
                        If foundRectangle.HasValue Then newRectangle = New Rectangle(foundRectangle.Value.Left + 1, foundRectangle.Value.Top + 1, foundRectangle.Value.Width - 2, foundRectangle.Value.Height - 2)
                    End If
                Else
                    ' Tratar de localizar el rectangulo desde el centro de la casilla
                    Dim center As New IntPoint(newRectangle.Left + newRectangle.Width \ 2, newRectangle.Top + newRectangle.Height \ 2)
                    Dim foundRectangle As Rectangle? = Me.FindRectangleInEdgeRanges(preparedImage, center, col, grosorMedioLineasDivisorias, grosorMaximoLineasDivisorias)
                    If foundRectangle.HasValue Then newRectangle = New Rectangle(foundRectangle.Value.Left + 1, foundRectangle.Value.Top + 1, foundRectangle.Value.Width - 2, foundRectangle.Value.Height - 2)
                End If

                Dim newExtrapolatedBlob As New MyBlob(newRectangle)
                ' Inserted at the front of ListaNuevos so the next iteration can take it as the
                ' seed and predict the box below it.
                ListaNuevos.Insert(0, newExtrapolatedBlob)

            End If

        Loop

    End Sub

    ''' <summary>
    ''' Moves both columns up by one row together: their bottom boxes are dropped and new top boxes,
    ''' from DeducirNewTop, are inserted at the front. The loop repeats until a pass moves nothing.
    ''' </summary>
    Private Sub Detectar_y_Corregir_Desplazamiento(ByVal preparedImage As UnmanagedImage, ByVal columnas As List(Of MyBlobs), ByVal grosorMedioLineasDivisorias As Single, ByVal grosorMaximoLineasDivisorias As Single)

        Dim MoverFilas As Boolean = False
        Do
            MoverFilas = False

            Dim bottomBlobs = _
                columnas.Select(Function(columna) _
                            New With {.Columna = columna, .TopInicial = columna.GetTopBlob,
                            .BottomInicial = columna.GetBottomBlob, .NewTop = columna.DeducirNewTop(grosorMedioLineasDivisorias)}).ToList

            ' A shift happens only if every column's bottom box fails the border check and every
            ' deduced top box passes it, so the columns always move in step.
            If bottomBlobs.All(Function(f) Not Me.VerificarBordesCasilla(preparedImage, f.BottomInicial, grosorMaximoLineasDivisorias)) _
                AndAlso bottomBlobs.All(Function(f) Me.VerificarBordesCasilla(preparedImage, f.NewTop, grosorMaximoLineasDivisorias)) Then

                For Each columnaInfo In bottomBlobs

                    columnaInfo.Columna.Insert(0, columnaInfo.NewTop)
                    columnaInfo.Columna.Remove(columnaInfo.BottomInicial)

                Next
                MoverFilas = True

            End If

        Loop While MoverFilas

    End Sub

    ''' <summary>
    ''' Classifies every box by its fill ratio. Left and right boxes of each row are included along
    ''' with loose boxes. With thresholds 0.12 and 0.15, a fill of 0.10 is unmarked, 0.13 doubtful
    ''' and 0.15 marked, because the comparisons are strict less-than.
    ''' </summary>
    Public Sub CalcularMarcados(ByVal preparedImage As UnmanagedImage, ByVal modelo As AcuseRecibo)

        Dim misCasillas As New List(Of Casilla)
        For Each fila In modelo.Casillas.Filas
            misCasillas.Add(fila.CasillaIzqda)
            misCasillas.Add(fila.CasillaDcha)
        Next
        For Each CasillaAislada In modelo.Casillas.CasillasSueltas
            misCasillas.Add(CasillaAislada)
        Next

        For Each Casilla In misCasillas

            ' A box with type 0 is always reported as unmarked, whatever its fill.
            If Casilla.TipoCasilla = 0 Then
                Casilla.EstadoMarca = EstadoMarcaEnum.NoMarcada
                Continue For
            End If

            If Casilla.PorcentajePintados < modelo.Casillas.Umbral_Dudosos Then
                Casilla.EstadoMarca = EstadoMarcaEnum.NoMarcada
            ElseIf Casilla.PorcentajePintados < modelo.Casillas.Umbral_Marcados Then
                Casilla.EstadoMarca = EstadoMarcaEnum.Dudosa
            Else
                Casilla.EstadoMarca = EstadoMarcaEnum.Marcada
            End If
        Next

    End Sub

    ''' <summary>
    ''' Assigns the detected boxes to the model rows top-down. Each column is sorted by Top, and
    ''' each row takes the next remaining box of that column. A box whose type is 0 converts to
    ''' False in the condition and consumes no box, so later rows shift up to take it.
    ''' </summary>
    Private Sub FillCasillasFromBlobs(ByVal modelo As Acuses.AcuseRecibo, ByVal columnas As List(Of MyBlobs))

        Dim ColumnaIzqda As MyBlobs = columnas.First
        Dim listaColumnaIzqda As List(Of MyBlob) = ColumnaIzqda.OrderBy(Function(f) f.Rectangle.Top).ToList

        Dim ColumnaDcha As MyBlobs = columnas.Last
        Dim listaColumnaDcha As List(Of MyBlob) = ColumnaDcha.OrderBy(Function(f) f.Rectangle.Top).ToList

        For Each Fila In modelo.Casillas.Filas

            ' Casilla izquierda
            If Fila.CasillaIzqda IsNot Nothing AndAlso Fila.CasillaIzqda.TipoCasilla Then

                ' Reaching this exception means the column has fewer detected boxes than the model
                ' has typed boxes in it.
                If listaColumnaIzqda.Count = 0 Then
                    Throw New Exception("Unexpected exception: Can't find blob for left rectangle in row " & Fila.NumeroFila)
                End If

                Dim casilla = Fila.CasillaIzqda
                Dim blob As MyBlob = listaColumnaIzqda.First
                FillCasillaFromBlob(casilla, blob)
                listaColumnaIzqda.Remove(blob)

            End If

            ' Casilla derecha
            If Fila.CasillaDcha IsNot Nothing AndAlso Fila.CasillaDcha.TipoCasilla Then

                If listaColumnaDcha.Count = 0 Then
                    Throw New Exception("Unexpected exception: Can't find blob for right rectangle in row " & Fila.NumeroFila)
                End If
                Dim casilla = Fila.CasillaDcha
                Dim blob As MyBlob = listaColumnaDcha.First
                FillCasillaFromBlob(casilla, blob)
                listaColumnaDcha.Remove(blob)
            End If

        Next

    End Sub

    Private Sub FillCasillaFromBlob(ByVal casilla As Casilla, ByVal blob As MyBlob)
        ' Fullness is one minus the painted fraction (see RecalcularFullness), so this stores the
        ' painted fraction rounded to two places. Example: a Fullness of 0.8632 gives 0.14.
        casilla.PorcentajePintados = System.Math.Round(1 - blob.Fullness, 2)
        ' Blobs built or moved by the searches carry ID 0 and are flagged as calculated rather
        ' than directly detected.
        casilla.Calculada = (blob.ID = 0)
        casilla.BordesDetectados = blob.BordesDetectados
        casilla.Rectangulo = blob.Rectangle
    End Sub

    ''' <summary>
    ''' Checks each side by probing lines from one pixel inside the expected frame outward, up to
    ''' twice the maximum line thickness. A side passes as soon as one probed line is entirely
    ''' black, and the box passes only when all four sides do. Example: Left 100 with a thickness of
    ''' 3 probes x = 102 down to 97.
    ''' </summary>
    Private Function VerificarBordesCasilla(ByVal preparedImage As UnmanagedImage, ByVal blob As MyBlob, ByVal grosorMaximoLineasDivisorias As Single) As Boolean

        'left
        Dim offsetLeft As Integer = 1
        Dim myBoolLeft As Boolean = False
        Do
            If offsetLeft > 2 * grosorMaximoLineasDivisorias Then
                Exit Do
            End If
            Dim leftX As Single = blob.Rectangle.Left + grosorMaximoLineasDivisorias - offsetLeft
            Dim Colores As List(Of Color) = Me.GetPixels(preparedImage, leftX, blob.Rectangle.Top, leftX, blob.Rectangle.Bottom - 1)
            ' Only pure black counts. This matches the binarised preparedImage, where line pixels
            ' are 0.
            myBoolLeft = Colores.All(Function(c2 As Color) c2.R = 0 And c2.G = 0 And c2.B = 0)

            If myBoolLeft Then
                Exit Do
            End If

            offsetLeft += 1
        Loop

        'right
        Dim offsetRight As Integer = 1
        Dim myBoolRight As Boolean = False
        Do
            If offsetRight > 2 * grosorMaximoLineasDivisorias Then
                Exit Do
            End If
            Dim rightX As Single = blob.Rectangle.Right - 1 - grosorMaximoLineasDivisorias + offsetRight
            Dim Colores As List(Of Color) = Me.GetPixels(preparedImage, rightX, blob.Rectangle.Top, rightX, blob.Rectangle.Bottom - 1)
            myBoolRight = Colores.All(Function(c2 As Color) c2.R = 0 And c2.G = 0 And c2.B = 0)

            If myBoolRight Then
                Exit Do
            End If

            offsetRight += 1
        Loop

        'top
        Dim offsetTop As Integer = 1
        Dim myBoolTop As Boolean = False
        Do
            If offsetTop > 2 * grosorMaximoLineasDivisorias Then
                Exit Do
            End If
            Dim topY As Single = blob.Rectangle.Top + grosorMaximoLineasDivisorias - offsetTop
            Dim Colores As List(Of Color) = Me.GetPixels(preparedImage, blob.Rectangle.Left, topY, blob.Rectangle.Right - 1, topY)
            myBoolTop = Colores.All(Function(c2 As Color) c2.R = 0 And c2.G = 0 And c2.B = 0)

            If myBoolTop Then
                Exit Do
            End If

            offsetTop += 1
        Loop

        'bottom
        Dim offsetBottom As Integer = 1
        Dim myBoolBottom As Boolean = False
        Do
            If offsetBottom > 2 * grosorMaximoLineasDivisorias Then
                Exit Do
            End If
            Dim bottomY As Single = blob.Rectangle.Bottom - 1 - grosorMaximoLineasDivisorias + offsetBottom
            Dim Colores As List(Of Color) = Me.GetPixels(preparedImage, blob.Rectangle.Left, bottomY, blob.Rectangle.Right - 1, bottomY)
            myBoolBottom = Colores.All(Function(c2 As Color) c2.R = 0 And c2.G = 0 And c2.B = 0)

            If myBoolBottom Then
                Exit Do
            End If

            offsetBottom += 1
        Loop

        Return myBoolLeft And myBoolRight And myBoolTop And myBoolBottom

    End Function

    ''' <summary>
    ''' Reads every pixel of the inclusive rectangle from (startX, startY) to (endX, endY), column
    ''' by column. Vertical or horizontal lines are the single-column or single-row cases used by
    ''' VerificarBordesCasilla.
    ''' </summary>
    Private Function GetPixels(ByVal preparedImage As UnmanagedImage, ByVal startX As Integer, ByVal startY As Integer, ByVal endX As Integer, ByVal endY As Integer) As List(Of Color)

        Dim myList As New List(Of Color)

        For i As Integer = startX To endX
            For j As Integer = startY To endY
                Dim myPixel As Color = preparedImage.GetPixel(i, j)
                myList.Add(myPixel)
            Next
        Next

        Return myList

    End Function

    ''' <summary>
    ''' Reads the pixels at the given points, in list order.
    ''' </summary>
    Private Function GetPixels(ByVal preparedImage As UnmanagedImage, ByVal puntos As List(Of AForge.IntPoint)) As List(Of Color)

        Dim myList As New List(Of Color)

        For Each p In puntos
            Dim myPixel As Color = preparedImage.GetPixel(p)
            myList.Add(myPixel)
        Next

        Return myList

    End Function


    ''' <summary>
    ''' When the top boxes of the two columns are not aligned, one box is added at the top of the
    ''' lagging column, aligned with the other column's top box. Example: with a tolerance of 9 px
    ''' and tops at 200 (left) and 260 (right), a right box is added at Y 200. At most one box is
    ''' added per call.
    ''' </summary>
    Private Sub Verificar_Añadir_PrimeraCasilla(ByVal preparedImage As UnmanagedImage, ByVal columnas As List(Of MyBlobs), ByVal toleranciaAlineacionHorizontal As Integer, ByVal grosorMedioLineasDivisorias As Single, ByVal grosorMaximoLineasDivisorias As Single)

        If columnas.Count = 2 Then

            Dim blobsColumnaIzqda As MyBlobs = columnas.First
            Dim blobsColumnaDcha As MyBlobs = columnas.Last
            If columnas.First.Count = 0 Or columnas.Last.Count = 0 Then Return

            Dim blobSuperiorIzqda As MyBlob = blobsColumnaIzqda.OrderBy(Function(f) f.Rectangle.Y).First
            Dim blobSuperiorDcha As MyBlob = blobsColumnaDcha.OrderBy(Function(f) f.Rectangle.Y).First

            If System.Math.Abs(blobSuperiorIzqda.Rectangle.Y - blobSuperiorDcha.Rectangle.Y) < toleranciaAlineacionHorizontal Then Return

            If blobSuperiorIzqda.Rectangle.Y < blobSuperiorDcha.Rectangle.Y Then

                ' Analizar si ha de ser añadida una nueva casilla a la derecha
                Dim RectanguloCandidato As Rectangle? = Nothing
                ' One pixel larger than the interior on every side. If this outline tests black,
                ' the interior at the column's X and average width is used directly.
                Dim rectanguloPosibleCasillaNueva As New Rectangle(blobsColumnaDcha.X - 1, blobSuperiorIzqda.Rectangle.Top - 1, CInt(blobsColumnaDcha.AnchuraMedia + 2), blobSuperiorIzqda.Rectangle.Height + 2)

                ' No hay casilla en la derecha, verificar si hay solapamiento que impida la creacion de la casilla derecha
                If Me._shapesHelper.CheckRectanguloNegro(preparedImage, rectanguloPosibleCasillaNueva) Then
                    RectanguloCandidato = New Rectangle(blobsColumnaDcha.X, blobSuperiorIzqda.Rectangle.Top, CInt(blobsColumnaDcha.AnchuraMedia), blobSuperiorIzqda.Rectangle.Height)
                End If

                If Not RectanguloCandidato.HasValue Then
                    ' Otherwise an edge search runs around the centre expected from the column's
                    ' average size.
                    Dim center As New IntPoint(blobsColumnaDcha.X + CInt(blobsColumnaDcha.AnchuraMedia) \ 2, _
                                               blobSuperiorIzqda.Rectangle.Y + CInt(blobsColumnaDcha.AlturaMedia) \ 2)
                    RectanguloCandidato = Me.FindRectangleInEdgeRanges(preparedImage, center, blobsColumnaDcha, grosorMedioLineasDivisorias, grosorMaximoLineasDivisorias)
                End If

                If RectanguloCandidato.HasValue Then
                    blobSuperiorDcha = New MyBlob(RectanguloCandidato.Value)
                    blobsColumnaDcha.Insert(0, blobSuperiorDcha)
                End If

            Else

                ' Analizar si ha de ser añadida una nueva casilla a la izquierda
                Dim RectanguloCandidato As Rectangle? = Nothing
                Dim rectanguloPosibleCasillaNueva As New Rectangle(blobsColumnaIzqda.X - 1, blobSuperiorDcha.Rectangle.Top - 1, CInt(blobsColumnaIzqda.AnchuraMedia + 2), blobSuperiorDcha.Rectangle.Height + 2)

                ' No hay casilla en la izquierda, verificar si hay solapamiento que impida la creacion de la casilla izquierda
                If Me._shapesHelper.CheckRectanguloNegro(preparedImage, rectanguloPosibleCasillaNueva) Then
                    RectanguloCandidato = New Rectangle(blobsColumnaIzqda.X, blobSuperiorDcha.Rectangle.Top, CInt(blobsColumnaIzqda.AnchuraMedia), blobSuperiorDcha.Rectangle.Height)
                End If

                If Not RectanguloCandidato.HasValue Then
                    Dim center As New IntPoint(blobsColumnaIzqda.X + CInt(blobsColumnaIzqda.AnchuraMedia) \ 2, _
                                               blobSuperiorDcha.Rectangle.Y + CInt(blobsColumnaIzqda.AlturaMedia) \ 2)
                    RectanguloCandidato = Me.FindRectangleInEdgeRanges(preparedImage, center, blobsColumnaIzqda, grosorMedioLineasDivisorias, grosorMaximoLineasDivisorias)

                End If

                If RectanguloCandidato.HasValue Then
                    blobSuperiorIzqda = New MyBlob(RectanguloCandidato.Value)
                    blobsColumnaIzqda.Insert(0, blobSuperiorIzqda)
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Recomputes fill for every box in both columns, using their final rectangles.
    ''' </summary>
    Private Sub RecalcularFullness(ByVal preparedImage As UnmanagedImage, ByVal columnas As List(Of MyBlobs))
        Dim todosLosBlobs As New List(Of MyBlob)
        For Each columna In columnas
            todosLosBlobs.AddRange(columna)
        Next

        For Each b In todosLosBlobs
            Me.RecalcularFullness(preparedImage, b)
        Next
    End Sub

    ''' <summary>
    ''' Crops the interior one pixel inside the rectangle and inverts it so ink becomes active
    ''' pixels. It counts how many active pixels fall inside a central ellipse. Fullness is one
    ''' minus that share, and an interior with no ink at all gets Fullness 1. The centre of gravity
    ''' of the ink is stored as well.
    ''' </summary>
    Private Sub RecalcularFullness(ByVal preparedImage As UnmanagedImage, ByVal blob As MyBlob)
        Try

            Dim rectanguloRecorte As New Rectangle(blob.Rectangle.Left + 1, blob.Rectangle.Top + 1, blob.Rectangle.Width - 2, blob.Rectangle.Height - 2)
            Dim cropFilter As Crop = New Crop(rectanguloRecorte)
            Dim blobImage As AForge.Imaging.UnmanagedImage = cropFilter.Apply(preparedImage)
            Call New Invert().ApplyInPlace(blobImage)

            ' Diagnostic dump only under a debugger, and a failed save is ignored.
            If System.Diagnostics.Debugger.IsAttached Then
                Try

                    blobImage.ToManagedImage.Save("C:\Temp\cuadro-casilla.png", ImageFormat.Png)
                Catch ex As Exception
                End Try
            End If

            ' Calcular el porcentaje de pixels activos dentro de la elipse central de la casilla

            Dim ActivePixels As List(Of IntPoint) = blobImage.CollectActivePixels.ToList
            If ActivePixels.Count = 0 Then
                blob.Fullness = 1
            Else
                Dim centro As New IntPoint(blobImage.Width \ 2, blobImage.Height \ 2)
                ' Multiplication binds before integer division, so a 53 px wide interior gives
                ' 42.4, rounded to 42, then 21 px. The ellipse's half-axes are therefore about 40%
                ' of the interior width and height, which keeps the frame's edges out of the
                ' count.
                Dim widthInterior As Long = 0.8 * blobImage.Width \ 2
                Dim heigthInterior As Long = 0.8 * blobImage.Height \ 2

                Dim casillaAbsoluta As List(Of IntPoint) = Me._utlRaster.RasterEllipseArea(centro.X, centro.Y, widthInterior, heigthInterior)

                ' The ellipse points form a list, so each Contains is a linear scan. The cost
                ' grows with the ink pixel count times the ellipse size.
                Dim casillaPintados As List(Of IntPoint) = ActivePixels.Where(Function(f) casillaAbsoluta.Contains(f)).ToList
                blob.Fullness = 1 - (casillaPintados.Count / casillaAbsoluta.Count)
                blob.CenterOfGravity = AForge.Math.Geometry.PointsCloud.GetCenterOfGravity(ActivePixels)
            End If

        Catch ex As Exception
            ' Logs and rethrows so an unexpected failure stops the detection instead of leaving a
            ' stale fill.
            SimpleLog.Log(ex)
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Rejects blobs outside the size range, then groups the rest into columns. Starting from the
    ''' blob closest to the centre of all accepted blobs, it groups every blob whose left or right
    ''' edge lies within the margin of that seed's, then repeats on the remainder. Example with a 9
    ''' px margin: a seed with edges 300/353 takes blobs at left 305 or at right 360.
    ''' </summary>
    Private Function ObtenerColumnas(ByVal blobs As Blob(), ByVal horizontalResolution As Integer, ByVal verticalResolution As Integer, ByVal numberOfColumns As Integer, ByVal maxColumnDistance As Integer, ByVal minWidth As Integer, ByVal minHeight As Integer, ByVal maxWidth As Integer, ByVal maxHeight As Integer) As List(Of List(Of Blob))

        Dim HorizontalToleranceMargin As Integer = maxColumnDistance 'verificar distancia real entre casillas

        Dim blobsRechazados As New List(Of Blob)
        Dim blobsTenidosEnConsideracion As New List(Of Blob)

        For Each blob In blobs


            If blob.Rectangle.Width < minWidth Then
                blobsRechazados.Add(blob)
            ElseIf blob.Rectangle.Width > maxWidth Then
                blobsRechazados.Add(blob)
            ElseIf blob.Rectangle.Height < minHeight Then
                blobsRechazados.Add(blob)
            ElseIf blob.Rectangle.Height > maxHeight Then
                blobsRechazados.Add(blob)
            Else
                blobsTenidosEnConsideracion.Add(blob)
            End If


        Next

        Dim coloumnas As New List(Of List(Of Blob))

        Dim blobsCenter As AForge.Point = PointsCloud.GetCenterOfGravity(blobsTenidosEnConsideracion.Select(Function(f) New IntPoint(CInt(f.CenterOfGravity.X), CInt(f.CenterOfGravity.Y))).ToList)
        Do While blobsTenidosEnConsideracion.Count <> 0

            ' Seeding from the centre makes the central groups form first, so margin-sized
            ' overlaps are resolved in their favour.
            Dim blobSeed As Blob = blobsTenidosEnConsideracion.OrderBy(Function(f) f.CenterOfGravity.DistanceTo(blobsCenter)).First
            ' agrupar los cercanos a blobSeed
            Dim list As New List(Of Blob)({blobSeed})
            list.AddRange(blobsTenidosEnConsideracion.Where(Function(f As Blob) As Boolean
                                                                If f Is blobSeed Then Return False
                                                                If System.Math.Abs(f.Rectangle.Left - blobSeed.Rectangle.Left) < HorizontalToleranceMargin Then Return True
                                                                If System.Math.Abs(f.Rectangle.Right - blobSeed.Rectangle.Right) < HorizontalToleranceMargin Then Return True
                                                                Return False
                                                            End Function))
            For Each b In list
                blobsTenidosEnConsideracion.Remove(b)
            Next
            coloumnas.Add(list)

        Loop
        ' Keeps the numberOfColumns largest groups by blob count and orders them left to right by
        ' their first blob, which is the seed.
        Return coloumnas.OrderByDescending(Function(f) f.Count).Take(numberOfColumns).OrderBy(Function(f) f.First.Rectangle.Left).ToList

    End Function


    ''' <summary>
    ''' Removes blobs whose distance from the centre of all boxes lies outside the mean plus or
    ''' minus three standard deviations. Example: a mean of 400 px and a deviation of 50 keep
    ''' distances from 250 to 550.
    ''' </summary>
    Private Sub FiltrarPorDistancias(ByVal columnas As List(Of MyBlobs))

        Dim todosLosBlobs As New List(Of MyBlob)
        For Each columna In columnas
            todosLosBlobs.AddRange(columna)
        Next

        ' The centre comes from rectangle centres, while the distances use each blob's centre of
        ' gravity.
        Dim centerOfGravity As AForge.Point = PointsCloud.GetCenterOfGravity(todosLosBlobs.Select(Function(f) New IntPoint(CInt(f.CentroRectangulo.X), CInt(f.CentroRectangulo.Y))).ToList)
        Dim arrayOfDistances As Single() = todosLosBlobs.Select(Function(f) f.CenterOfGravity.DistanceTo(centerOfGravity)).ToArray
        Dim MeanDistance As Single = arrayOfDistances.Average
        Dim StdDevDistance As Single = UtlEstadist.StdDev(arrayOfDistances, MeanDistance)

        Dim StdDevNumberTolerance As Integer = 3
        Dim minDistanceToDetect As Single = MeanDistance - StdDevNumberTolerance * StdDevDistance
        Dim maxDistanceToDetect As Single = MeanDistance + StdDevNumberTolerance * StdDevDistance

        For Each columna In columnas

            Dim toRemove As IEnumerable(Of MyBlob) = columna.Where(Function(f) Not (f.CenterOfGravity.DistanceTo(centerOfGravity) >= minDistanceToDetect And _
                        f.CenterOfGravity.DistanceTo(centerOfGravity) <= maxDistanceToDetect))

            For Each b In toRemove.ToList
                columna.Remove(b)
            Next

        Next

    End Sub

    ''' <summary>
    ''' Estimates divider-line thickness from the vertical gaps between each box and the next one
    ''' below it. Gaps of half an average box height or more are ignored as missing rows. After
    ''' removing gaps beyond three standard deviations, the mean is the typical thickness and the
    ''' mean plus three deviations is the maximum.
    ''' </summary>
    Private Sub CalcularGrosorLineasDivisorias(ByVal columnas As List(Of MyBlobs), ByRef grosorMedio As Single, ByRef grosorMaximo As Single)

        ' Metodo 1: Distancia entre casillas, media, std, limitando el rango
        Dim DistanceList As New List(Of Single)
        For Each columna In columnas
            For Each t In columna.OrderBy(Function(f) f.Rectangle.Top).ToList
                Dim lowerBlob = t
                Dim br As MyBlob = columna.Where(Function(f) f.Rectangle.Top > lowerBlob.Rectangle.Bottom).OrderBy(Function(f) f.Rectangle.Top).FirstOrDefault
                If br Is Nothing Then Continue For
                ' For boxes separated by one printed line this gap is that line's width, because
                ' BlobCounter rectangles cover only the white interiors.
                Dim separation As Integer = br.Rectangle.Top - lowerBlob.Rectangle.Bottom
                If separation < columna.AlturaMedia / 2 Then
                    DistanceList.Add(br.Rectangle.Top - lowerBlob.Rectangle.Bottom)
                End If
            Next
        Next

        If DistanceList.Count = 0 Then
            grosorMedio = 1 ' At least we assume that there will be a 1 px of white between black lines
            grosorMaximo = 1
            Return
        End If

        Dim StdDevNumberTolerance As Integer = 3
        Dim MeanDistance As Single = DistanceList.Average
        Dim StdDevDistance As Single = UtlEstadist.StdDev(DistanceList.ToArray, MeanDistance)

        Dim newDistanceList As List(Of Single) = DistanceList.Where(Function(f) f >= MeanDistance - StdDevNumberTolerance * StdDevDistance And _
                                                                        f <= MeanDistance + StdDevNumberTolerance * StdDevDistance).ToList
        ' When no gap is an outlier, the first statistics are kept. Otherwise the mean and
        ' deviation are recomputed without the outliers.
        If DistanceList.Count = newDistanceList.Count Then
            grosorMedio = MeanDistance
            grosorMaximo = grosorMedio + StdDevNumberTolerance * StdDevDistance
            Return
        End If

        MeanDistance = newDistanceList.Average
        StdDevDistance = UtlEstadist.StdDev(newDistanceList.ToArray, MeanDistance)

        grosorMedio = MeanDistance
        grosorMaximo = grosorMedio + StdDevNumberTolerance * StdDevDistance

    End Sub

    ''' <summary>
    ''' Example: 2.5 mm at 300 dpi is 29.53 px, which the assignment to Integer rounds to 30.
    ''' </summary>
    Public Shared Function mm_To_pixels(ByVal distMM As Single, ByVal resolution As Integer) As Integer
        Dim distPixels As Integer = distMM * resolution / 25.4
        Return distPixels
    End Function

    ''' <summary>
    ''' Example: 30 px at 300 dpi is 2.54 mm. The division is in floating point, so a resolution of
    ''' 0 yields infinity or NaN rather than an exception.
    ''' </summary>
    Public Shared Function pixels_To_mm(ByVal distPixels As Integer, ByVal resolution As Integer) As Single
        Dim distMM As Single = distPixels * 25.4 / resolution
        Return distMM
    End Function

End Class
End Namespace
