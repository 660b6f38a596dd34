' Locates the machine-readable zone of an upright passport image as a pixel rectangle in the
' public Mzr_ fields, assuming 300 DPI. CalcularROI_MZRPasaporte first reads the image size. It
' then has ZonaAnchor find a reference mark with the A5 or A6 template, chosen from the page size
' in centimetres held by ModComponenteGdPicture. It checks the match accuracy and the mark's
' distance from the left and bottom edges before placing the rectangle just above and to the right
' of the mark. The CalcularZonasPorPosicion methods instead place a fixed strip along the bottom
' of the page, using the image size saved by the last CalcularROI_MZRPasaporte call.
Imports Lorvivex
Friend Class Class_Pasaportes_DetectarZonaMZR
    Public Mzr_left As Integer = 0
    Public Mzr_top As Integer = 0
    Public Mzr_width As Integer = 0
    Public Mzr_height As Integer = 0
    ''' <summary>
    ''' Holds the anchor position and accuracy from the latest detection; ValidarZonasOMR and the
    ''' distance methods read it, and ValidarZonasOMR may move its anchor_top.
    ''' </summary>
    Public ZonaAnchor As Class_Pasaportes_DetectarZonaOMR = New Class_Pasaportes_DetectarZonaOMR
    Private _IdImage As Integer = 0
    Private _Image_width As Integer = 0
    Private _Image_height As Integer = 0
    Private Const ResolucionDPI As Integer = 300
    ''' <summary>
    ''' Returns Correcto with the Mzr_ fields set only when detection and validation both pass; on
    ''' any failure it returns EResultado.OMR and this call leaves the Mzr_ fields unchanged.
    ''' </summary>
    Public Function CalcularROI_MZRPasaporte(ByVal Id_Image As Integer) As Resultado
        Dim Res_ As New Resultado With {.Codigo = EResultado.Correcto}
        Try
            _IdImage = Id_Image

            _Image_height = ModComponenteGdPicture.oGdPictureImaging.GetHeight(_IdImage)
            _Image_width = ModComponenteGdPicture.oGdPictureImaging.GetWidth(_IdImage)

            ' Identificar primero si ya viene recortado
            If (ModDetectarTipoDocumento.EsPasaporteVerticalSinRecortar(ModComponenteGdPicture.dAnchoCentimetros, ModComponenteGdPicture.dAltoCentimetros) OrElse ModDetectarTipoDocumento.EsPasaporteVerticalA5MalRecortado(ModComponenteGdPicture.dAnchoCentimetros, ModComponenteGdPicture.dAltoCentimetros)) Then
                Res_ = ZonaAnchor.DetectarZonaOMR_PasaportesA5(_IdImage)
            Else
                Res_ = ZonaAnchor.DetectarZonaOMR_PasaportesA6(_IdImage)
            End If

            ' A failed template match returns the detector's own Resultado as it is.
            If Res_.Codigo <> EResultado.Correcto Then Return Res_

            ' Pages of the badly trimmed A5 size need accuracy of at least 85 before the band
            ' checks below; exactly 85 passes here and then falls into ValidarZonasOMR's band
            ' above 83.
            If ModDetectarTipoDocumento.EsPasaporteVerticalA5MalRecortado(ModComponenteGdPicture.dAnchoCentimetros, ModComponenteGdPicture.dAltoCentimetros) AndAlso ZonaAnchor.accuracyZonaOMR < 85 Then 'Si la precision es baja
                Res_.Codigo = EResultado.OMR
                Res_.Texto = "Error al detectar Zona MZR. Zonas OMR no confiables"
                Return Res_
            End If

            If ValidarZonasOMR() Then
                ' The thresholds are 30 px (0.1 in) and 15 px (0.05 in): an anchor at x=40 gives
                ' Mzr_left 6, one at x=20 gives 11, and one at x=12 stays 12.
                If ZonaAnchor.anchor_left > ResolucionDPI * 0.1 Then
                    ' anchor_left 300 * 0.1
                    Mzr_left = 6
                Else
                    If ZonaAnchor.anchor_left > (ResolucionDPI * 0.05) Then
                        ' Generamos un margen izdo. respecto del doble QR
                        Mzr_left = ZonaAnchor.anchor_left - 9
                    Else
                        Mzr_left = ZonaAnchor.anchor_left
                    End If
                End If

                ' Example: an image 1000 px high and 700 px wide, with anchor_top 800 and Mzr_left
                ' 11, gives Mzr_top 725, Mzr_height 245 and Mzr_width 665.
                Mzr_top = ZonaAnchor.anchor_top - 75 'Para dar margen superior
                Mzr_height = _Image_height - Mzr_top - 30 ' Margen inferior
                Mzr_width = _Image_width - Mzr_left - 24 ' Margen derecho
            Else
                Res_.Codigo = EResultado.OMR
                Res_.Texto = "Error al detectar Zona MZR. Zonas OMR no confiables"
            End If

        Catch ex As Exception
            Res_.Codigo = EResultado.OMR
            Res_.Texto = "Error al detectar Zona OMR en el documento actual en DetectarZonaOMR_PasaportesA6 " & vbCr & ex.Message
        End Try

        Return Res_
    End Function
    ''' <summary>
    ''' Accepts the anchor by accuracy band, requiring it to sit nearer the left and bottom edges as
    ''' accuracy drops; at 80.7 or below it always fails. Each band is open at its lower end, so 85
    ''' itself lands in the band above 83.
    ''' </summary>
    Private Function ValidarZonasOMR() As Boolean
        Dim res_ As Boolean = True

        If ZonaAnchor.accuracyZonaOMR > 85 Then
            res_ = True
        ElseIf ZonaAnchor.accuracyZonaOMR > 83 Then
            If CalcularDistanciaMargenIzdoInches() <= 0.4 AndAlso CalcularDistanciaMargenInferiorInches() <= 1 Then
                res_ = True
            Else
                res_ = False
            End If
        ElseIf ZonaAnchor.accuracyZonaOMR > 82 Then
            If CalcularDistanciaMargenIzdoInches() <= 0.5 AndAlso CalcularDistanciaMargenInferiorInches() <= 0.6 Then
                '20150827 Se ajustan margen ya que aparecen muchas imagenes fuera del margen
                res_ = True
            Else
                res_ = False
            End If
        ElseIf ZonaAnchor.accuracyZonaOMR > 80.7 Then
            ' Only this tightest case moves anchor_top 75 px up in the shared ZonaAnchor, so the
            ' caller's Mzr_top ends 150 px above the detected mark. Overall this band accepts
            ' whenever left < 0.92 in and bottom < 1.56 in.
            If CalcularDistanciaMargenIzdoInches() < 0.3 AndAlso CalcularDistanciaMargenInferiorInches() < 0.4 Then
                ' Recalculamos la zona ANCHOR
                ZonaAnchor.anchor_top = ZonaAnchor.anchor_top - 75
                res_ = True
            Else
                If CalcularDistanciaMargenIzdoInches() < 0.5 AndAlso CalcularDistanciaMargenInferiorInches() < 0.8 Then
                    res_ = True
                Else
                    If CalcularDistanciaMargenIzdoInches() < 0.92 AndAlso CalcularDistanciaMargenInferiorInches() < 1.56 Then
                        res_ = True
                    Else
                        res_ = False
                    End If
                End If

            End If
        Else
            res_ = False
        End If
        Return res_
    End Function
    ''' <summary>
    ''' Converts pixels to inches at 300 DPI: anchor_left 90 gives 0.3.
    ''' </summary>
    Public Function CalcularDistanciaMargenIzdoInches() As Double
        Return (ZonaAnchor.anchor_left / ResolucionDPI)
    End Function
    Public Function CalcularDistanciaMargenSuperiorInches() As Double
        Return (ZonaAnchor.anchor_top / ResolucionDPI)
    End Function
    ''' <summary>
    ''' Reads _Image_height, so it is only meaningful after CalcularROI_MZRPasaporte has stored the
    ''' image size; anchor_top 1500 on an 1800 px image gives 1.0.
    ''' </summary>
    Public Function CalcularDistanciaMargenInferiorInches() As Double
        Return ((_Image_height - ZonaAnchor.anchor_top) / ResolucionDPI)
    End Function
    ''' <summary>
    ''' Places a strip 276 px (0.92 in) tall at the bottom: on an 1800 px image Mzr_top is 1524 and
    ''' Mzr_height 267, leaving 9 px below and 6 px on each side. Always returns True.
    ''' </summary>
    Public Function CalcularZonasPorPosicionA6() As Boolean
        Dim Res_ As Boolean = True
        Mzr_top = (_Image_height - (ResolucionDPI * 0.92))
        Mzr_height = (_Image_height - Mzr_top - 9)

        Mzr_left = 6
        Mzr_width = _Image_width - 12
        Return Res_
    End Function
    ''' <summary>
    ''' Same layout with a 300 px (1 in) strip: Mzr_top is the height minus 300 and Mzr_height is
    ''' 291.
    ''' </summary>
    Public Function CalcularZonasPorPosicionA5() As Boolean
        Dim Res_ As Boolean = True
        Mzr_top = _Image_height - ResolucionDPI
        Mzr_height = (_Image_height - Mzr_top - 9)

        Mzr_left = 6
        Mzr_width = _Image_width - 12
        Return Res_
    End Function
    ''' <summary>
    ''' Uses a taller 330 px strip that reaches the bottom edge, with a 3 px left inset and width
    ''' W−3, so it ends at the right edge. Always returns True.
    ''' </summary>
    Public Function CalcularZonasPorPosicionA5MAlRecortados() As Boolean
        Dim Res_ As Boolean = True
        Mzr_top = _Image_height - (ResolucionDPI * 1.1)
        Mzr_height = _Image_height - Mzr_top

        Mzr_left = 3
        Mzr_width = _Image_width - 3
        Return Res_
    End Function
End Class
