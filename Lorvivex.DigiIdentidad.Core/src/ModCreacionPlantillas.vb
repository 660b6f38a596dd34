' Runs developer experiments on identity-document scans through the shared oGdPictureImaging
' object. These are batch OCR trials that try several preprocessing chains per TIFF, routines that
' cut fixed-size pattern images, build tagged template sets and test template matching, a reader
' that parses OCR text files in pairs, and a TIFF page splitter. Every OCR trial clones the loaded
' image once per variant, filters the clone, hands it to ModOCR.OCR and releases it, so the loaded
' image stays untouched. The crop rectangle in intX, intY, intancho and intalto is shared by the
' pattern cutters and the detection test, so patterns and probe images come out the same size.
' Detection only sees templates registered earlier in the same session, and several routines end
' with ADRStartNewTemplateConfig, so templates must be built again after them.
Imports System.IO
Imports System.Drawing
Imports Lorvivex.DigiIdentidad.Core.ClassDocumentoIdentidad
Imports Lorvivex.ImageUtilities.Configuracion
Imports GdPicture9
Imports Lorvivex.DigiIdentidad.Core.Configuracion
Imports Lorvivex.DigiIdentidad.Core.ClassDocumentoIdentidad.DNI

Module ModCreacionPlantillas

    'rellenar con valores nuevo
    Public intancho As Integer = 275
    ''' <summary>
    ''' Together with intancho above and intX and intY below, this is the crop rectangle in pixels
    ''' (left 20, top 20, width 275, height 80) used by CortarPatrones, CortarPatronesJPG and
    ''' PruebaDetectarPlantillas. The fields are public so other code can change them before a run.
    ''' Pattern crops and probe crops only stay comparable if both are cut with the same values.
    ''' </summary>
    Public intalto As Integer = 80
    Public intX As Integer = 20
    Public intY As Integer = 20

    ''' <summary>
    ''' Set to the full path of each file as a batch loop loads it, and overwritten at the start of
    ''' every file, so it only names the file currently being processed.
    ''' </summary>
    Private globalstrimage As String

    ''' <summary>
    ''' File names of template configurations. ColorPaso1.pla and ColorJPG.pla are the names
    ''' CrearPlantillas and CrearPlantillasJPG save to, although those routines spell them out as
    ''' literals.
    ''' </summary>
    Private Const NombrePlantillaImagenes As String = "DNINIEColor.pla" 'Original
    Private Const NombrePlantillaImagenesPaso1 As String = "ColorPaso1.pla" 'Paso1 Para que coja solo dos iamgenes
    Private Const NombrePlantillaImagenesJPG As String = "ColorJPG.pla"

    ''' <summary>
    ''' Tries nine preprocessing chains on every TIFF in one folder and writes each OCR result to
    ''' its own text file so the chains can be compared. Always returns 0. Outputs go into a new
    ''' subfolder of the source folder, and GetFiles only searches the top directory, so the TIFFs
    ''' saved there are not picked up as input by later runs.
    ''' </summary>
    Public Function PruebasOCRDniNiePlastificado() As Integer

        'Pruebas OCR para una carpeta de documentos para buscar la mejor opcion de preproceso

        Dim strZonePruebas As String
        'ruta donde debe estar el original
        strZonePruebas = "E:\SrvImage\Identidad\IdentidadSinProcesar\Fi6130MarioLopez\ditarjeta\"
        Dim strRutaImage As String = "E:\SrvImage\Identidad\IdentidadSinProcesar\Fi6130MarioLopez\ditarjeta\"
        ' Now.ToFileTime yields a different number on each run, so every run writes to a fresh
        ' folder. MkDir raises an error if the folder already exists.
        strZonePruebas += Now.ToFileTime.ToString & "\"
        MkDir(strZonePruebas)
        ' Set once before the loop so it is in force for every TiffCreateMultiPageFromFileICM call
        ' below.
        oGdPictureImaging.TiffOpenMultiPageForWrite(True)
        ' Never assigned here, so it stays 0 and every output name carries a 0 after the source
        ' name: scan.tif gives scan.tif0PR1.txt, scan.tif0Pr1.tif and so on.
        Dim intnumPag As Integer
        For Each file As System.IO.FileInfo In New DirectoryInfo(strRutaImage).GetFiles("*.TIF")
            'Creamos una clon
            Dim gdImage As Integer = oGdPictureImaging.TiffCreateMultiPageFromFileICM(file.FullName)
            globalstrimage = file.FullName
            ' A positive value is a valid image handle. A failed load skips all variants, but the
            ' release after the block still runs.
            If gdImage > 0 Then
                ' Each variant starts from a fresh clone so filters from one chain never carry
                ' into the next. The clone is released before the next one is made, and gdImage
                ' itself is never filtered.
                Dim ImagClon As Integer = oGdPictureImaging.CreateClonedGdPictureImage(gdImage)
                'AplicamosContraste
                'Contraste de 10
                oGdPictureImaging.SetContrast(ImagClon, 10)
                ' Variant 1 applies contrast 10 and then FxBlackNWhite at the original size. The
                ' same character-set string goes to every OCR call, while the numeric arguments
                ' change per variant, so each result file reflects its own settings.
                oGdPictureImaging.FxBlackNWhite(ImagClon, BitonalReduction.Highest)
                ModOCR.OCR("spa", strZonePruebas + file.Name & Trim(Str(intnumPag)) & "PR1.txt", ImagClon, False, 2, 17, 34, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿")
                ' Only variants 1 and 9 save an image, so the picture can be checked beside its
                ' OCR text. Saving uncompressed keeps the pixels exact.
                oGdPictureImaging.SaveAsTIFF(ImagClon, strZonePruebas + file.Name & Trim(Str(intnumPag)) & "Pr1.tif", TiffCompression.TiffCompressionNONE)
                oGdPictureImaging.ReleaseGdPictureImage(ImagClon)

                ImagClon = oGdPictureImaging.CreateClonedGdPictureImage(gdImage)
                'AplicamosContraste
                'Contraste de 10
                oGdPictureImaging.SetContrast(ImagClon, 10)
                ' Variant 2 enlarges to 200 percent after the contrast step and before binarizing.
                oGdPictureImaging.Scale(ImagClon, 200.0!, Drawing2D.InterpolationMode.HighQualityBicubic)
                oGdPictureImaging.FxBlackNWhite(ImagClon, BitonalReduction.Highest)
                ModOCR.OCR("spa", strZonePruebas + file.Name & Trim(Str(intnumPag)) & "PR2.txt", ImagClon, False, 2, 35, 0, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿")
                oGdPictureImaging.ReleaseGdPictureImage(ImagClon)


                ImagClon = oGdPictureImaging.CreateClonedGdPictureImage(gdImage)
                'AplicamosContraste
                'Contraste de 10
                oGdPictureImaging.Scale(ImagClon, 300.0!, Drawing2D.InterpolationMode.HighQualityBicubic)
                ' Variant 3 scales to 300 percent before the contrast step, the reverse of the
                ' order in variant 2.
                oGdPictureImaging.SetContrast(ImagClon, 10)
                oGdPictureImaging.FxBlackNWhite(ImagClon, BitonalReduction.Highest)
                ModOCR.OCR("spa", strZonePruebas + file.Name & Trim(Str(intnumPag)) & "PR3.txt", ImagClon, False, 2, 55, 100, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿")
                oGdPictureImaging.ReleaseGdPictureImage(ImagClon)

                ImagClon = oGdPictureImaging.CreateClonedGdPictureImage(gdImage)
                'AplicamosContraste
                oGdPictureImaging.FxStretchContrast(ImagClon)
                ' Variant 4 stretches contrast, scales to 300 percent and binarizes with
                ' ConvertTo1BppAT instead of FxBlackNWhite.
                oGdPictureImaging.Scale(ImagClon, 300.0!, Drawing2D.InterpolationMode.HighQualityBicubic)
                oGdPictureImaging.ConvertTo1BppAT(ImagClon)
                ModOCR.OCR("spa", strZonePruebas + file.Name & Trim(Str(intnumPag)) & "PR4.txt", ImagClon, False, 2, 55, 100, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿")
                oGdPictureImaging.ReleaseGdPictureImage(ImagClon)


                ImagClon = oGdPictureImaging.CreateClonedGdPictureImage(gdImage)
                'AplicamosContraste
                oGdPictureImaging.FxSharpen(ImagClon)
                ' Variant 5 sharpens first, then stretches contrast and binarizes at the original
                ' size.
                oGdPictureImaging.FxStretchContrast(ImagClon)
                oGdPictureImaging.FxBlackNWhite(ImagClon, BitonalReduction.Highest)
                ModOCR.OCR("spa", strZonePruebas + file.Name & Trim(Str(intnumPag)) & "PR5.txt", ImagClon, False, 2, 18, 34, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿")
                oGdPictureImaging.ReleaseGdPictureImage(ImagClon)

                ImagClon = oGdPictureImaging.CreateClonedGdPictureImage(gdImage)
                ' Variants 6 to 8 have no contrast step. Variant 6 scales to 200 percent and uses
                ' ConvertTo1BppAT, variant 7 uses ConvertTo1BppAT at the original size, and
                ' variant 8 uses FxBlackNWhite only.
                oGdPictureImaging.Scale(ImagClon, 200.0!, Drawing2D.InterpolationMode.HighQualityBicubic)
                oGdPictureImaging.ConvertTo1BppAT(ImagClon)
                ModOCR.OCR("spa", strZonePruebas + file.Name & Trim(Str(intnumPag)) & "PR6.txt", ImagClon, False, 2, 38, 65, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿")
                oGdPictureImaging.ReleaseGdPictureImage(ImagClon)


                ImagClon = oGdPictureImaging.CreateClonedGdPictureImage(gdImage)
                oGdPictureImaging.ConvertTo1BppAT(ImagClon)
                ModOCR.OCR("spa", strZonePruebas + file.Name & Trim(Str(intnumPag)) & "PR7.txt", ImagClon, False, 2, 18, 34, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿")
                oGdPictureImaging.ReleaseGdPictureImage(ImagClon)


                ImagClon = oGdPictureImaging.CreateClonedGdPictureImage(gdImage)
                oGdPictureImaging.FxBlackNWhite(ImagClon, BitonalReduction.Highest)
                ModOCR.OCR("spa", strZonePruebas + file.Name & Trim(Str(intnumPag)) & "PR8.txt", ImagClon, False, 2, 18, 34, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿")
                oGdPictureImaging.ReleaseGdPictureImage(ImagClon)

                ImagClon = oGdPictureImaging.CreateClonedGdPictureImage(gdImage)
                ' Variant 9 saves the scaled image before binarizing, so Pr9.tif shows the input
                ' to ConvertTo1Bpp rather than its result. ConvertTo1Bpp then applies a fixed
                ' threshold of 125.
                oGdPictureImaging.Scale(ImagClon, 300.0!, Drawing2D.InterpolationMode.HighQualityBicubic)
                oGdPictureImaging.SaveAsTIFF(ImagClon, strZonePruebas + file.Name & Trim(Str(intnumPag)) & "Pr9.tif", TiffCompression.TiffCompressionNONE)
                oGdPictureImaging.ConvertTo1Bpp(ImagClon, 125)
                ModOCR.OCR("spa", strZonePruebas + file.Name & Trim(Str(intnumPag)) & "PR9.txt", ImagClon, False, 2, 55, 100, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿")
                oGdPictureImaging.ReleaseGdPictureImage(ImagClon)
            End If
            ' Releases the loaded image once all variants are done. This runs even when the load
            ' failed and gdImage is 0.
            oGdPictureImaging.ReleaseGdPictureImage(gdImage)
        Next
        ' Discards the template configuration held by the imaging object, so any templates
        ' registered earlier in the session are gone after this trial.
        oGdPictureImaging.ADRStartNewTemplateConfig()
        Return 0
    End Function
    ''' <summary>
    ''' Single-variant form of the OCR trial: for each input file it applies contrast 10 and
    ''' FxBlackNWhite, then writes the OCR text and an uncompressed TIFF of the binarized clone.
    ''' Always returns 0. Unlike the other trials, it leaves the template configuration untouched.
    ''' </summary>
    Public Function PruebasOCReDNITarjeta() As Integer
        'Pruebas OCR para una carpeta de documentos para buscar la mejor opcion de preproceso
        Dim strZonePruebas As String
        'ruta donde debe estar el original
        strZonePruebas = "C:\NotEscanDI\ArchivosImagenes\IdentidadSinProcesar\fi6130DigiIdentidad\"
        Dim strRutaImage As String = "C:\NotEscanDI\ArchivosImagenes\IdentidadSinProcesar\fi6130DigiIdentidad\"
        strZonePruebas += Now.ToFileTime.ToString & "\"
        MkDir(strZonePruebas)
        oGdPictureImaging.TiffOpenMultiPageForWrite(True)
        Dim intnumPag As Integer
        For Each file As System.IO.FileInfo In New DirectoryInfo(strRutaImage).GetFiles("*.TIF")
            'Creamos una clon
            Dim gdImage As Integer = oGdPictureImaging.TiffCreateMultiPageFromFileICM(file.FullName)
            globalstrimage = file.FullName
            If gdImage > 0 Then
                Dim ImagClon As Integer = oGdPictureImaging.CreateClonedGdPictureImage(gdImage)
                'AplicamosContraste
                'Contraste de 10
                oGdPictureImaging.SetContrast(ImagClon, 10)
                oGdPictureImaging.FxBlackNWhite(ImagClon, BitonalReduction.Highest)
                ModOCR.OCR("spa", strZonePruebas + file.Name & Trim(Str(intnumPag)) & "PR1bn.txt", ImagClon, False, 2, 18, 34, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿")
                ' This TIFF is the same binarized clone that OCR has just read.
                oGdPictureImaging.SaveAsTIFF(ImagClon, strZonePruebas + file.Name & Trim(Str(intnumPag)) & "Pr1.tif", TiffCompression.TiffCompressionNONE)
                oGdPictureImaging.ReleaseGdPictureImage(ImagClon)
            End If


            oGdPictureImaging.ReleaseGdPictureImage(gdImage)


        Next

        Return 0
    End Function

    ''' <summary>
    ''' Residence-permit OCR trial that runs nine preprocessing chains per TIFF, some of which
    ''' filter the upper and lower parts of the card separately through a region of interest. Always
    ''' returns 0. The output folder is a subfolder of the source folder, and GetFiles reads only
    ''' the top directory, so earlier outputs are not read back as input.
    ''' </summary>
    Public Function PruebasOCRPResidencia() As Integer
        'Pruebas OCR para una carpeta de documentos para buscar la mejor opcion de preproceso
        Dim strZonePruebas As String
        Dim rutassss As String
        'ruta donde debe estar el original
        strZonePruebas = "D:\IdentidadSinRrocesar\Fi6130MarioLopez\DITarjeta\Split_Tarjeta\PResidencia\"
        rutassss = "D:\IdentidadSinRrocesar\Fi6130MarioLopez\DITarjeta\Split_Tarjeta\PResidencia\"
        ' The folder name is fixed; an existing folder is kept, so a second run writes into it
        ' again.
        strZonePruebas += "129712201580367357\"
        Directory.CreateDirectory(strZonePruebas)
        oGdPictureImaging.TiffOpenMultiPageForWrite(True)
        Dim intnumPag As Integer
        For Each file As System.IO.FileInfo In New DirectoryInfo(rutassss).GetFiles("*.TIF")
            'Creamos una clon
            Dim gdImage As Integer = oGdPictureImaging.TiffCreateMultiPageFromFileICM(file.FullName)
            globalstrimage = file.FullName
            If gdImage > 0 Then
                Dim ImagClon As Integer = oGdPictureImaging.CreateClonedGdPictureImage(gdImage)

                ' Pr1.tif is saved before any filter, so unlike the first trial it keeps the clone
                ' exactly as loaded.
                oGdPictureImaging.SaveAsTIFF(ImagClon, strZonePruebas + file.Name & Trim(Str(intnumPag)) & "Pr1.tif", TiffCompression.TiffCompressionNONE)

                'AplicamosContraste
                'Contraste de 10
                oGdPictureImaging.SetContrast(ImagClon, 10)
                oGdPictureImaging.FxBlackNWhite(ImagClon, BitonalReduction.Highest)
                ModOCR.OCR("spa", strZonePruebas + file.Name & Trim(Str(intnumPag)) & "PR1bn.txt", ImagClon, False, 2, 18, 34, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿")
                oGdPictureImaging.ReleaseGdPictureImage(ImagClon)

                ' Variants 2 and 3 repeat variant 1 with contrast 100 and 130.
                ImagClon = oGdPictureImaging.CreateClonedGdPictureImage(gdImage)
                'AplicamosContraste
                oGdPictureImaging.SetContrast(ImagClon, 100)
                oGdPictureImaging.FxBlackNWhite(ImagClon, BitonalReduction.Highest)
                ModOCR.OCR("spa", strZonePruebas + file.Name & Trim(Str(intnumPag)) & "PR2bn.txt", ImagClon, False, 2, 18, 34, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿")

                oGdPictureImaging.ReleaseGdPictureImage(ImagClon)

                ImagClon = oGdPictureImaging.CreateClonedGdPictureImage(gdImage)
                'AplicamosContraste
                oGdPictureImaging.SetContrast(ImagClon, 130)
                oGdPictureImaging.FxBlackNWhite(ImagClon, BitonalReduction.Highest)
                ModOCR.OCR("spa", strZonePruebas + file.Name & Trim(Str(intnumPag)) & "PR3bn.txt", ImagClon, False, 2, 18, 34, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿")
                oGdPictureImaging.ReleaseGdPictureImage(ImagClon)

                ImagClon = oGdPictureImaging.CreateClonedGdPictureImage(gdImage)
                'AplicamosContraste
                Dim x As Integer = 0
                Dim y As Integer = 0
                Dim width As Integer = oGdPictureImaging.GetWidth(gdImage)
                ' Sizes are read from gdImage, not the clone; they match because no variant here
                ' rescales. SetROI takes left, top, width and height, so y is passed as left and x
                ' as top. The first region therefore spans the full width and the top three
                ' quarters: a height of 1000 gives 1000 - Int(250) = 750.
                Dim Height As Integer = oGdPictureImaging.GetHeight(gdImage) - Int(oGdPictureImaging.GetHeight(gdImage) / 4)
                ' SetROI takes no image handle, so the rectangle is state of the imaging object
                ' and stays in force for later calls until ResetROI.
                oGdPictureImaging.SetROI(y, x, width, Height)
                oGdPictureImaging.SetContrast(ImagClon, 130)
                oGdPictureImaging.FxBlackNWhite(ImagClon, BitonalReduction.Highest)
                Dim cadena As String = ""
                ' The region reader is called once per region, both times with the same cadena
                ' variable.
                ModOCR.OCRDoc_PermisioResidencia(ImagClon, cadena, True, True, 32, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿", 0, "")
                oGdPictureImaging.ResetROI()
                ' The second region starts where the first ended and stops 5 pixels above the
                ' bottom. With a height of 1000, top is 750 and height is 1000 - 5 - 750 = 245.
                x = Height
                y = 0
                width = oGdPictureImaging.GetWidth(gdImage)
                Height = oGdPictureImaging.GetHeight(gdImage) - 5 - x
                oGdPictureImaging.SetROI(y, x, width, Height)
                ' Brightness and contrast here act on the clone that the first pass already
                ' binarized, not on a fresh copy.
                oGdPictureImaging.SetBrightness(ImagClon, 40)
                oGdPictureImaging.SetContrast(ImagClon, 160)
                oGdPictureImaging.FxBlackNWhite(ImagClon, BitonalReduction.Highest)
                ModOCR.OCRDoc_PermisioResidencia(ImagClon, cadena, True, True, 32, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿", 0, "")
                ' Reset before the whole-image OCR that follows, so no region is left in force for
                ' the next variant.
                oGdPictureImaging.ResetROI()

                ' PR4bn.txt holds the OCR of the whole clone after both regional passes.
                ModOCR.OCR("spa", strZonePruebas + file.Name & Trim(Str(intnumPag)) & "PR4bn.txt", ImagClon, False, 2, 18, 34, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿")
                oGdPictureImaging.ReleaseGdPictureImage(ImagClon)

                ImagClon = oGdPictureImaging.CreateClonedGdPictureImage(gdImage)
                'AplicamosContraste
                oGdPictureImaging.FxStretchContrast(ImagClon)
                ' Variant 5 stretches contrast over the whole card before binarizing.
                oGdPictureImaging.FxBlackNWhite(ImagClon, BitonalReduction.Highest)
                ModOCR.OCR("spa", strZonePruebas + file.Name & Trim(Str(intnumPag)) & "PR5bn.txt", ImagClon, False, 2, 18, 34, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿")
                oGdPictureImaging.ReleaseGdPictureImage(ImagClon)
                ImagClon = oGdPictureImaging.CreateClonedGdPictureImage(gdImage)
                'AplicamosContraste
                x = 0
                y = 0
                width = oGdPictureImaging.GetWidth(gdImage)
                ' Variant 6 splits the card at a third of the height minus 20 pixels. With a
                ' height of 900, the top region covers rows 0 to 279 and gets FxStretchContrast.
                ' The second region starts at row 280 with height 900 - 10 - 280 = 610 and gets
                ' contrast 130, which leaves the last 10 rows unfiltered.
                Height = Int(oGdPictureImaging.GetHeight(gdImage) / 3) - 20
                oGdPictureImaging.SetROI(y, x, width, Height)
                oGdPictureImaging.FxStretchContrast(ImagClon)
                oGdPictureImaging.ResetROI()
                x = Int(oGdPictureImaging.GetHeight(gdImage) / 3) - 20
                y = 0
                width = oGdPictureImaging.GetWidth(gdImage)
                Height = oGdPictureImaging.GetHeight(gdImage) - 10 - x
                oGdPictureImaging.SetROI(y, x, width, Height)
                oGdPictureImaging.SetContrast(ImagClon, 130)
                oGdPictureImaging.ResetROI()
                ' Binarization runs after ResetROI, so it covers the whole clone, including the
                ' bottom rows the regional steps left alone.
                oGdPictureImaging.FxBlackNWhite(ImagClon, BitonalReduction.Highest)
                ModOCR.OCR("spa", strZonePruebas + file.Name & Trim(Str(intnumPag)) & "PR6bn.txt", ImagClon, False, 2, 20, 32, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿")
                oGdPictureImaging.ReleaseGdPictureImage(ImagClon)

                ' Variants 7 and 8 raise brightness by 40 and then apply contrast 180 or 160 to
                ' the whole card.
                ImagClon = oGdPictureImaging.CreateClonedGdPictureImage(gdImage)
                'AplicamosContraste
                oGdPictureImaging.SetBrightness(ImagClon, 40)
                oGdPictureImaging.SetContrast(ImagClon, 180)
                oGdPictureImaging.FxBlackNWhite(ImagClon, BitonalReduction.Highest)
                ModOCR.OCR("spa", strZonePruebas + file.Name & Trim(Str(intnumPag)) & "PR7bn.txt", ImagClon, False, 2, 20, 32, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿")
                oGdPictureImaging.ReleaseGdPictureImage(ImagClon)

                ImagClon = oGdPictureImaging.CreateClonedGdPictureImage(gdImage)
                'AplicamosContraste
                oGdPictureImaging.SetBrightness(ImagClon, 40)
                oGdPictureImaging.SetContrast(ImagClon, 160)
                oGdPictureImaging.FxBlackNWhite(ImagClon, BitonalReduction.Highest)
                ModOCR.OCR("spa", strZonePruebas + file.Name & Trim(Str(intnumPag)) & "PR8bn.txt", ImagClon, False, 2, 20, 32, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿")
                oGdPictureImaging.ReleaseGdPictureImage(ImagClon)

                ImagClon = oGdPictureImaging.CreateClonedGdPictureImage(gdImage)
                'AplicamosContraste

                x = 0
                y = 0
                width = oGdPictureImaging.GetWidth(gdImage)
                ' Variant 9 uses the same split as variant 6. The top part gets brightness 40 and
                ' contrast 180; the rest gets brightness 20 and stretched contrast.
                Height = Int(oGdPictureImaging.GetHeight(gdImage) / 3) - 20
                oGdPictureImaging.SetROI(y, x, width, Height)
                oGdPictureImaging.SetBrightness(ImagClon, 40)
                oGdPictureImaging.SetContrast(ImagClon, 180)
                oGdPictureImaging.ResetROI()
                x = Int(oGdPictureImaging.GetHeight(gdImage) / 3) - 20
                y = 0
                width = oGdPictureImaging.GetWidth(gdImage)
                Height = oGdPictureImaging.GetHeight(gdImage) - 10 - x
                oGdPictureImaging.SetROI(y, x, width, Height)
                oGdPictureImaging.SetBrightness(ImagClon, 20)
                oGdPictureImaging.FxStretchContrast(ImagClon)
                oGdPictureImaging.ResetROI()
                oGdPictureImaging.FxBlackNWhite(ImagClon, BitonalReduction.Highest)
                ModOCR.OCR("spa", strZonePruebas + file.Name & Trim(Str(intnumPag)) & "PR9bn.txt", ImagClon, False, 2, 20, 32, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿")
                oGdPictureImaging.ReleaseGdPictureImage(ImagClon)


            End If


            ' Releases the loaded image once per file, whether or not it loaded.
            oGdPictureImaging.ReleaseGdPictureImage(gdImage)


        Next

        oGdPictureImaging.ADRStartNewTemplateConfig()
        Return 0
    End Function
    ''' <summary>
    ''' Recorta los patrones del color
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CortarPatrones()
        ' Cuts the shared crop rectangle out of every file whose name contains origen and saves it
        ' beside the source under the name without that word, keeping the source TIFF compression.
        ' For example, DnieAOrigen.Tif becomes DnieA.Tif, one of the names CrearPlantillas loads
        ' from this same folder.
        Dim strzona As String = "C:\00Repositorio\JuanMartin\EscanDniDll\Configuracion\ZonasImagen\FI6110\"
        Dim strNombreNuevo As String
        Dim gestion As Boolean = False
        For Each file As System.IO.FileInfo In New DirectoryInfo(strzona).GetFiles("*origen*.*")
            ' Called inside the loop so it is in force before each file is loaded.
            oGdPictureImaging.TiffOpenMultiPageForWrite(True)
            Dim gdImage As Integer = oGdPictureImaging.TiffCreateMultiPageFromFileICM(file.FullName)
            If gdImage > 0 Then
                ' Replace ignores case, like GetFiles, so the output name drops "origen" in any
                ' spelling and never matches its own source file.
                strNombreNuevo = file.DirectoryName & "\" & Replace(file.Name, "Origen", "", 1, -1, CompareMethod.Text)
                ' Crop changes gdImage in place, so the saved file holds only the cropped area.
                oGdPictureImaging.Crop(gdImage, intX, intY, intancho, intalto)
                oGdPictureImaging.SaveAsTIFF(gdImage, strNombreNuevo, oGdPictureImaging.GetTiffCompression(gdImage))
            End If
            oGdPictureImaging.ReleaseGdPictureImage(gdImage)
            If gestion Then Exit For
        Next
    End Sub

    ''' <summary>
    ''' Recorta los patrones del color
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CortarPatronesJPG()
        ' JPEG counterpart of CortarPatrones. It loads each origen file as a single image, crops
        ' the same rectangle and saves as JPEG at quality 100. The output keeps the source
        ' extension, so PermisoResidenciaAOrigen.JPG becomes PermisoResidenciaA.JPG, which
        ' CrearPlantillasJPG loads.
        Dim strzona As String = "C:\00repositorio\JuanMartin\EscanDniDll\Configuracion\ZonasImagen\ScanSnap\"
        Dim strNombreNuevo As String
        Dim gestion As Boolean = False
        For Each file As System.IO.FileInfo In New DirectoryInfo(strzona).GetFiles("*origen*.*")
            Dim gdImage As Integer = oGdPictureImaging.CreateGdPictureImageFromFile(file.FullName)
            If gdImage > 0 Then
                strNombreNuevo = file.DirectoryName & "\" & Replace(file.Name, "Origen", "", 1, -1, CompareMethod.Text)
                oGdPictureImaging.Crop(gdImage, intX, intY, intancho, intalto)
                oGdPictureImaging.SaveAsJPEG(gdImage, strNombreNuevo, 100)
            End If
            oGdPictureImaging.ReleaseGdPictureImage(gdImage)
            If gestion Then Exit For
        Next
    End Sub


    ''' <summary>
    ''' Registers seven pattern images from one folder as templates, tags each with the name that
    ''' PruebaDetectarPlantillas matches on, and saves the set as ColorPaso1.pla. A file that fails
    ''' to load only raises a message showing GetStat; the tag and save steps still run.
    ''' ADRSaveTemplateConfig writes every template registered in the imaging object, so templates
    ''' left from an earlier call are saved too unless ADRStartNewTemplateConfig ran in between.
    ''' </summary>
    Public Sub CrearPlantillas()
        'cargamos todas las plantillas para dni
        Dim Tem1 As Integer = oGdPictureImaging.ADRCreateTemplateFromFileICM("C:\00Repositorio\JuanMartin\EscanDniDll\Configuracion\ZonasImagen\FI6110\DnieA.Tif")
        If Tem1 = 0 Then MsgBox("Can't create TemplateID1 Error number: " & Str(oGdPictureImaging.GetStat))
        oGdPictureImaging.ADRSetTemplateTag(Tem1, "DnieA")
        Dim Tem2 As Integer = oGdPictureImaging.ADRCreateTemplateFromFileICM("C:\00Repositorio\JuanMartin\EscanDniDll\Configuracion\ZonasImagen\FI6110\PermisoResidenciaA.Tif")
        If Tem2 = 0 Then MsgBox("Can't create TemplateID2 Error number: " & Str(oGdPictureImaging.GetStat))
        oGdPictureImaging.ADRSetTemplateTag(Tem2, "PermisoResidenciaA")
        Dim Tem4 As Integer = oGdPictureImaging.ADRCreateTemplateFromFileICM("C:\00Repositorio\JuanMartin\EscanDniDll\Configuracion\ZonasImagen\FI6110\DniA.Tif")
        If Tem4 = 0 Then MsgBox("Can't create TemplateID4 Error number: " & Str(oGdPictureImaging.GetStat))
        oGdPictureImaging.ADRSetTemplateTag(Tem4, "DniA")
        Dim Tem6 As Integer = oGdPictureImaging.ADRCreateTemplateFromFile("C:\00Repositorio\JuanMartin\EscanDniDll\Configuracion\ZonasImagen\FI6110\DniEB.Tif")
        If Tem6 = 0 Then MsgBox("Can't create TemplateID6 Error number: " & Str(oGdPictureImaging.GetStat))
        oGdPictureImaging.ADRSetTemplateTag(Tem6, "DniEB")
        Dim Tem7 As Integer = oGdPictureImaging.ADRCreateTemplateFromFile("C:\00Repositorio\JuanMartin\EscanDniDll\Configuracion\ZonasImagen\FI6110\PermisoResidenciab.Tif")
        If Tem7 = 0 Then MsgBox("Can't create TemplateID7 Error number: " & Str(oGdPictureImaging.GetStat))
        oGdPictureImaging.ADRSetTemplateTag(Tem7, "PermisoResidenciab")
        Dim Tem9 As Integer = oGdPictureImaging.ADRCreateTemplateFromFile("C:\00Repositorio\JuanMartin\EscanDniDll\Configuracion\ZonasImagen\FI6110\DniB.Tif")
        If Tem9 = 0 Then MsgBox("Can't create TemplateID9 Error number: " & Str(oGdPictureImaging.GetStat))
        oGdPictureImaging.ADRSetTemplateTag(Tem9, "DniB")
        '// cargamos los Dictintivos
        Dim Tem11 As Integer = oGdPictureImaging.ADRCreateTemplateFromFileICM("C:\00Repositorio\JuanMartin\EscanDniDll\Configuracion\ZonasImagen\FI6110\PermisoConducirA.Tif")
        If Tem11 = 0 Then MsgBox("Can't create TemplateID11 Error number: " & Str(oGdPictureImaging.GetStat))
        oGdPictureImaging.ADRSetTemplateTag(Tem11, "PermisoConducirA")
        '// guardamos las plantillas en fichero
        oGdPictureImaging.ADRSaveTemplateConfig("C:\00Repositorio\JuanMartin\EscanDniDll\Configuracion\ZonasImagen\FI6110\ColorPaso1.pla")
        MsgBox("Creada con Exito la plantilla de patrones: " & "ColorPaso1.pla")
    End Sub

    ''' <summary>
    ''' Builds the same seven tagged templates as CrearPlantillas from the JPEG crops and saves them
    ''' as ColorJPG.pla. Load failures are handled the same message-only way, and templates
    ''' accumulate in the imaging object in the same manner.
    ''' </summary>
    Public Sub CrearPlantillasJPG()
        'cargamos todas las plantillas para dni
        Dim Tem1 As Integer = oGdPictureImaging.ADRCreateTemplateFromFileICM("C:\00Repositorio\JuanMartin\EscanDniDll\Configuracion\ZonasImagen\ScanSnap\DnieA.JPG")
        If Tem1 = 0 Then MsgBox("Can't create TemplateID1 Error number: " & Str(oGdPictureImaging.GetStat))
        oGdPictureImaging.ADRSetTemplateTag(Tem1, "DnieA")
        Dim Tem2 As Integer = oGdPictureImaging.ADRCreateTemplateFromFileICM("C:\00Repositorio\JuanMartin\EscanDniDll\Configuracion\ZonasImagen\ScanSnap\PermisoResidenciaA.JPG")
        If Tem2 = 0 Then MsgBox("Can't create TemplateID2 Error number: " & Str(oGdPictureImaging.GetStat))
        oGdPictureImaging.ADRSetTemplateTag(Tem2, "PermisoResidenciaA")
        Dim Tem4 As Integer = oGdPictureImaging.ADRCreateTemplateFromFileICM("C:\00Repositorio\JuanMartin\EscanDniDll\Configuracion\ZonasImagen\ScanSnap\DniA.JPG")
        If Tem4 = 0 Then MsgBox("Can't create TemplateID4 Error number: " & Str(oGdPictureImaging.GetStat))
        oGdPictureImaging.ADRSetTemplateTag(Tem4, "DniA")
        Dim Tem6 As Integer = oGdPictureImaging.ADRCreateTemplateFromFile("C:\00Repositorio\JuanMartin\EscanDniDll\Configuracion\ZonasImagen\ScanSnap\DniEB.JPG")
        If Tem6 = 0 Then MsgBox("Can't create TemplateID6 Error number: " & Str(oGdPictureImaging.GetStat))
        oGdPictureImaging.ADRSetTemplateTag(Tem6, "DniEB")
        Dim Tem7 As Integer = oGdPictureImaging.ADRCreateTemplateFromFile("C:\00Repositorio\JuanMartin\EscanDniDll\Configuracion\ZonasImagen\ScanSnap\PermisoResidenciab.JPG")
        If Tem7 = 0 Then MsgBox("Can't create TemplateID7 Error number: " & Str(oGdPictureImaging.GetStat))
        oGdPictureImaging.ADRSetTemplateTag(Tem7, "PermisoResidenciab")
        Dim Tem9 As Integer = oGdPictureImaging.ADRCreateTemplateFromFile("C:\00Repositorio\JuanMartin\EscanDniDll\Configuracion\ZonasImagen\ScanSnap\DniB.JPG")
        If Tem9 = 0 Then MsgBox("Can't create TemplateID9 Error number: " & Str(oGdPictureImaging.GetStat))
        oGdPictureImaging.ADRSetTemplateTag(Tem9, "DniB")
        '// cargamos los Dictintivos
        Dim Tem11 As Integer = oGdPictureImaging.ADRCreateTemplateFromFileICM("C:\00Repositorio\JuanMartin\EscanDniDll\Configuracion\ZonasImagen\ScanSnap\PermisoConducirA.JPG")
        If Tem11 = 0 Then MsgBox("Can't create TemplateID11 Error number: " & Str(oGdPictureImaging.GetStat))
        oGdPictureImaging.ADRSetTemplateTag(Tem11, "PermisoConducirA")
        '// guardamos las plantillas en fichero
        oGdPictureImaging.ADRSaveTemplateConfig("C:\00Repositorio\JuanMartin\EscanDniDll\Configuracion\ZonasImagen\ScanSnap\ColorJPG.pla")
        MsgBox("Creada con Exito la plantilla de patrones: " & "ColorJPG.pla")
    End Sub

    ''' <summary>
    ''' Interactive check of template matching. Every page of every TIFF in a folder is cropped with
    ''' the shared rectangle, written to a temporary file and compared with the templates currently
    ''' registered; a Yes/No box then shows the chosen tag and each template's confidence. It loads
    ''' no template file itself, so templates must be registered first, for example by
    ''' CrearPlantillas in the same session.
    ''' </summary>
    Public Sub PruebaDetectarPlantillas()
        Try
            Dim strRutaImage As String = "E:\SrvImage\Identidad\IdentidadSinProcesar\fi6130DigiIdentidad\"
            Dim i As Integer

            Dim selectedTemplateID As Integer

            Dim gestion As Boolean = False
            oGdPictureImaging.TiffOpenMultiPageForWrite(True)
            For Each file As System.IO.FileInfo In New DirectoryInfo(strRutaImage).GetFiles("*.TIF")
                'Creamos una clon
                Dim gdImage As Integer = oGdPictureImaging.TiffCreateMultiPageFromFileICM(file.FullName)
                globalstrimage = file.FullName
                If gdImage > 0 Then

                    Dim intnumPag As Integer = oGdPictureImaging.TiffGetPageCount(gdImage)
                    'recorremos las paginas
                    For contadorPag As Integer = 1 To intnumPag

                        ' Pages are numbered from 1 up to the count returned by TiffGetPageCount.
                        oGdPictureImaging.TiffSelectPage(gdImage, contadorPag)

                        ' Pages narrower than 8.4 cm are skipped with a message, before any crop
                        ' is made.
                        If ModDetectarTipoDocumento.AnchoenCentimetros(gdImage) < 8.4 Then
                            MsgBox("intannch")
                            Continue For
                        End If
                        'Pasa la imagen del dni completa A ) las dimensiones correctas de la imagen patron recortada
                        oGdPictureImaging.Crop(gdImage, intX, intY, intancho, intalto)

                        'lo grabamos en temporal para imagenes generadas
                        oGdPictureImaging.SaveAsTIFF(gdImage, Configuracion.Configuracion.RutaCarpetaTemporal() & "Borrame" & Trim(Str(contadorPag)) & ".TIF", oGdPictureImaging.GetTiffCompression(gdImage))
                        '
                        'devuelve la plantilla abierta de la imagen
                        selectedTemplateID = oGdPictureImaging.ADRGetCloserTemplateForFileICM(Configuracion.Configuracion.RutaCarpetaTemporal() & "Borrame" & Trim(Str(contadorPag)) & ".TIF")
                        '
                        'visualizamos las diferentes planillas con la certeza devuelta y el nombre de las planillas
                        '
                        Dim cadena As String = ""
                        ' Template IDs are looked up by position, from 1 to ADRGetTemplateCount,
                        ' and each line pairs a tag with the confidence the last comparison gave
                        ' that template. The temporary file name carries only the page number, so
                        ' page 1 of every TIFF reuses Borrame1.TIF.
                        For i = 1 To oGdPictureImaging.ADRGetTemplateCount()
                            cadena = cadena & vbCr & oGdPictureImaging.ADRGetTemplateTag(oGdPictureImaging.ADRGetTemplateID(i)) + ": " & oGdPictureImaging.ADRGetLastConfidenceFromTemplate(oGdPictureImaging.ADRGetTemplateID(i))
                        Next i

                        ' Answering No sets gestion and leaves the page loop; the outer loop then
                        ' stops after releasing the current image.
                        If MsgBox("TIPO: " & oGdPictureImaging.ADRGetTemplateTag(selectedTemplateID) & Str(oGdPictureImaging.ADRGetLastConfidence()) & " %" & vbCr & vbCr & vbCr & "LAST Confidence is: " & Str(oGdPictureImaging.ADRGetLastConfidence()) & " %" & cadena, vbYesNo) = MsgBoxResult.No Then
                            gestion = True
                            Exit For
                        End If
                        'selecionamos el tipo de templada
                        Select Case oGdPictureImaging.ADRGetTemplateTag(selectedTemplateID)
                            Case "DnieA"
                            Case "DniEB"
                            Case "PermisoResidenciaA"
                                'N/A
                            Case "PermisoResidenciab"
                                'N/A
                            Case "PermisoConducirA"
                            Case "PermisoConducirB"
                            Case "DniA"
                            Case "DniB"
                        End Select
                    Next
                End If

                oGdPictureImaging.ReleaseGdPictureImage(gdImage)

                If gestion Then Exit For
            Next

            ' Templates are discarded at the end, so a second run needs them registered again.
            ' This step is skipped when an exception is caught.
            oGdPictureImaging.ADRStartNewTemplateConfig()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Feeds OCR text files to the ID parser in pairs. A file at an even position starts a new
    ''' ntnDocumentoIdentidad, the next file fills the same object, and after each odd position
    ''' ClassDNITomaDecisiones runs on the pair. Pairing follows the order GetFiles returns, which
    ''' .NET does not guarantee to be sorted.
    ''' </summary>
    Public Sub PruebaLeerDatosDniCaraA()
        Dim strTextoOCR As String = ""
        Try
            Dim ClassDNIObtenerDatos As ClassDNIObtenerDatos
            Dim datos() As String
            Dim oDniDatos As ntnDocumentoIdentidad = Nothing
            Dim strRutaImage As String = "E:\SrvImage\Identidad\IdentidadSinProcesar\Fi6130MarioLopez\DniNiePlastificado\PruebasOCR\129660369465095390"
            Dim i As Integer = 0


            For Each file As System.IO.FileInfo In New DirectoryInfo(strRutaImage).GetFiles("*.TXT", SearchOption.TopDirectoryOnly)
                Dim leer As New StreamReader(file.FullName, System.Text.Encoding.UTF8)
                strTextoOCR = ""
                ' Even test: i = 4 gives 2 = 2, so a new document is created; i = 3 gives 1.5
                ' against 1, so the current document is kept.
                If i / 2 = Int(i / 2) Then
                    oDniDatos = New ntnDocumentoIdentidad
                End If

                ' Each line is prefixed with vbCrLf, so the text starts with a line break and the
                ' first element after splitting is empty.
                Do While leer.EndOfStream = False
                    strTextoOCR += vbCrLf & leer.ReadLine
                Loop
                leer.Close()
                leer.Dispose()
                ' Blank files are not parsed but still advance i, so they still take their place
                ' in a pair.
                If Not String.IsNullOrEmpty(Trim(strTextoOCR)) Then
                    ClassDNIObtenerDatos = New ClassDNIObtenerDatos(oDniDatos)
                    ' IDESP is removed before splitting on carriage return. The line feed of each
                    ' break stays at the start of the following element, and the array passes in
                    ' that form to LimpiarArrayOCR.
                    datos = strTextoOCR.Replace("IDESP", "").Split(vbCr)

                    datos = LimpiarArrayOCR(datos)
                    ' The back side is tested first. Otherwise the text is treated as a front side
                    ' when the OCR test says so or when there are at most seven elements (upper
                    ' bound 6); text that matches neither is not parsed.
                    If ModDetectarTipoDocumento.EsCaraBPorTenerICAO(strTextoOCR) Then
                        ClassDNIObtenerDatos.ObtenerDatosDniB(datos)
                    ElseIf ModDetectarTipoDocumento.EsCaraDniPorOcr(strTextoOCR) Or datos.GetUpperBound(0) <= 6 Then
                        ClassDNIObtenerDatos.ObtenerDatosDniA(datos)
                    End If

                End If

                ' Odd i closes a pair: at i = 1 the decisions run on the document created at i =
                ' 0.
                If i / 2 - Int(i / 2) > 0 Then
                    Dim DecisionTomar As New ClassDNITomaDecisiones(oDniDatos)
                    DecisionTomar.TomaDecisiones()
                End If
                i += 1
            Next


        Catch ex As Exception
            ' Any exception shows its message and ends the run, so later files are not read.
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes every page of every TIFF in a folder as a separate file in a new timestamped
    ''' subfolder, keeping each page's compression. For example, page 2 of scan.tif becomes
    ''' scan.tif2.TIF. The subfolder sits inside the source folder and GetFiles searches only the
    ''' top directory, so the output is not read again as input.
    ''' </summary>
    Sub SplitTIF()
        Try
            Dim rutahace As String = "H:\SrvImage\Identidad\IdentidadSinProcesar\Fi6110Robles\Debug_Nie\"
            rutahace += Now.ToFileTime.ToString & "\"
            MkDir(rutahace)

            Dim strRupass As String = "H:\SrvImage\Identidad\IdentidadSinProcesar\Fi6110Robles\Debug_Nie\"


            Dim gestion As Boolean = False
            oGdPictureImaging.TiffOpenMultiPageForWrite(True)
            For Each file As System.IO.FileInfo In New DirectoryInfo(strRupass).GetFiles("*.TIF")
                'Creamos una clon
                Dim gdImage As Integer = oGdPictureImaging.TiffCreateMultiPageFromFileICM(file.FullName)
                globalstrimage = file.FullName
                If gdImage > 0 Then

                    Dim intnumPag As Integer = oGdPictureImaging.TiffGetPageCount(gdImage)
                    'recorremos las paginas
                    For contadorPag As Integer = 1 To intnumPag

                        oGdPictureImaging.TiffSelectPage(gdImage, contadorPag)
                        oGdPictureImaging.SaveAsTIFF(gdImage, rutahace & file.Name & Trim(Str(contadorPag)) & ".TIF", oGdPictureImaging.GetTiffCompression(gdImage))

                    Next
                End If

                oGdPictureImaging.ReleaseGdPictureImage(gdImage)

                If gestion Then Exit For
            Next
            ' Clears the imaging object's template configuration, so templates registered before
            ' this call are gone afterwards.
            oGdPictureImaging.ADRStartNewTemplateConfig()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

End Module
