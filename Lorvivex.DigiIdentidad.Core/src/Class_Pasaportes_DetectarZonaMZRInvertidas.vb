' Checks whether an upside-down passport image matches the inverted A5 or A6 anchor template well
' enough. It chooses between the two with the same page-size test as the upright class.
' CalcularROI_MZRPasaporteInvertido reports Correcto only when the match succeeds and its accuracy
' passes the threshold for the chosen template.
Imports Lorvivex
Friend Class Class_Pasaportes_DetectarZonaMZRInvertidas
    Private Mzr_left As Integer = 0
    Private Mzr_top As Integer = 0
    Private Mzr_width As Integer = 0
    Private Mzr_height As Integer = 0
    Private ZonaAnchorInvertidas As Class_Pasaportes_DetectarZonaOMR = New Class_Pasaportes_DetectarZonaOMR
    Private _IdImage As Integer = 0
    Private _Image_width As Integer = 0
    Private _Image_height As Integer = 0
    Private Const ResolucionDPI As Integer = 300
    Public Function CalcularROI_MZRPasaporteInvertido(ByVal Id_Image As Integer) As Resultado
        ' Stays False unless the chosen validator accepts, and in that case the otherwise Correcto
        ' result becomes EResultado.OMR.
        Dim ZonasOMRValidas As Boolean = False
        Dim Res_ As New Resultado With {.Codigo = EResultado.Correcto}
        Try
            _IdImage = Id_Image

            _Image_height = ModComponenteGdPicture.oGdPictureImaging.GetHeight(_IdImage)
            _Image_width = ModComponenteGdPicture.oGdPictureImaging.GetWidth(_IdImage)

            ' Identificar primero si ya viene recortado
            If (ModDetectarTipoDocumento.EsPasaporteVerticalSinRecortar(ModComponenteGdPicture.dAnchoCentimetros, ModComponenteGdPicture.dAltoCentimetros) OrElse ModDetectarTipoDocumento.EsPasaporteVerticalA5MalRecortado(ModComponenteGdPicture.dAnchoCentimetros, ModComponenteGdPicture.dAltoCentimetros)) Then
                Res_ = ZonaAnchorInvertidas.DetectarZonaOMR_PasaportesA5Invertido(_IdImage)
                If Res_.Codigo <> EResultado.Correcto Then Return Res_

                If ValidarZonasOMR() Then
                    ZonasOMRValidas = True
                End If

            Else
                Res_ = ZonaAnchorInvertidas.DetectarZonaOMR_PasaportesA6Invertido(_IdImage)
                If Res_.Codigo <> EResultado.Correcto Then Return Res_
                If ValidarZonasOMRInvertida() Then
                    ZonasOMRValidas = True
                End If
            End If
            If Not ZonasOMRValidas Then
                Res_.Codigo = EResultado.OMR
                Res_.Texto = "Error al detectar Zona MZR. Zonas OMR no confiables"
            End If
        Catch ex As Exception
            ' Exceptions become EResultado.OMR, with the exception message appended after a
            ' carriage return.
            Res_.Codigo = EResultado.OMR
            Res_.Texto = "Error al detectar Zona OMR en el documento actual en DetectarZonaOMR_PasaportesA6 " & vbCr & ex.Message
        End Try

        Return Res_
    End Function
    ''' <summary>
    ''' Inverted A5 matches need accuracy above 84; a value of exactly 84 fails.
    ''' </summary>
    Private Function ValidarZonasOMR() As Boolean
        Dim res_ As Boolean = True

        If ZonaAnchorInvertidas.accuracyZonaOMR > 84 Then
            res_ = True
        Else
            res_ = False
        End If

        Return res_
    End Function
    ''' <summary>
    ''' Inverted A6 matches pass with accuracy above 82, a lower bar than the A5 path.
    ''' </summary>
    Private Function ValidarZonasOMRInvertida() As Boolean
        Dim res_ As Boolean = True

        If ZonaAnchorInvertidas.accuracyZonaOMR > 82 Then
            res_ = True
        Else
            res_ = False
        End If

        Return res_
    End Function
End Class
