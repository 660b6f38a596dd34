' Deskews an image held by oGdPictureImaging and crops it to a rectangle that is either found by
' border detection or taken from stored fields. RercortarCrop_BrotherADS retries border detection
' at rising thresholds, and ValidarMedidas accepts a result only if it falls inside one of several
' size and position ranges. The four private rectangle fields are shared: CropBorders writes them,
' ValidarMedidas may overwrite them, and Crop then uses them. _ImageId must be set before the
' call.
Imports GdPicture9

Friend Class ntnRecortarImagen_BrotherADS
    Public _ImageId As Integer = 0

    Private intLeft As Integer = 0
    Private intTop As Integer = 0
    Private intWidth As Integer = 0
    Private intHeight As Integer = 0
    Public CaraB As Boolean = False
    ''' <summary>
    ''' Returns True only when a detected rectangle passed ValidarMedidas and was cropped. The CaraB
    ''' path always returns False. Any exception is swallowed, and the flag is returned as it stood
    ''' at that point.
    ''' </summary>
    Public Function RercortarCrop_BrotherADS() As Boolean
        Dim blnValidCrop As Boolean = False
        Dim fin As Boolean = False
        Dim varAutoCrop As Integer = 80

        Try

            If CaraB Then
                oGdPictureImaging.AutoDeskew(_ImageId)
                ' This crop uses whatever the fields hold: zeros on a new instance, or the values
                ' left by an earlier call on the same instance.
                oGdPictureImaging.Crop(_ImageId, intLeft, intTop, intWidth, intHeight)
            Else
                oGdPictureImaging.AutoDeskew(_ImageId)

                ' Thresholds tried on repeated failure are 80, 85, 90, 91, 92, 93 and 94. The step
                ' is +5 up to 85 and +1 above it, and the loop stops once the threshold reaches
                ' 95.
                While Not fin
                    ' The fields are reset so that a failed attempt's rectangle is not carried
                    ' into the next detection.
                    intLeft = 0
                    intTop = 0
                    intWidth = 0
                    intHeight = 0
                    oGdPictureImaging.CropBorders(_ImageId, varAutoCrop, GdPicture9.ReferencePoint.ReferencePointTopLeft, intLeft, intTop, intWidth, intHeight)

                    If ValidarMedidas() Then
                        fin = True
                        oGdPictureImaging.Crop(_ImageId, intLeft, intTop, intWidth, intHeight)
                        blnValidCrop = True
                    Else
                        If varAutoCrop > 85 Then
                            varAutoCrop = varAutoCrop + 1
                        Else
                            varAutoCrop = varAutoCrop + 5
                        End If
                        If varAutoCrop >= 95 Then
                            fin = True
                        End If
                    End If
                End While
            End If
            ' When no rectangle was accepted, the image is only deskewed a second time and is left
            ' uncropped.
            If Not blnValidCrop Then
                oGdPictureImaging.AutoDeskew(_ImageId)
            End If
        Catch ex As Exception
        End Try
        Return blnValidCrop
    End Function

    ''' <summary>
    ''' Returns True when the rectangle is out of range. For example, left 200, top 3, width 2060
    ''' and height 910 gives False.
    ''' </summary>
    Public Function MedidasInCorrectasCheque(ByVal intLeft As Integer, ByVal intTop As Integer, ByVal intWidth As Integer, ByVal intHeight As Integer) As Boolean
        Dim blnMedNoValidas As Boolean
        Try
            blnMedNoValidas = True

            If intLeft < 150 OrElse intLeft > 260 Then
                Return blnMedNoValidas
            End If

            If intWidth < 2055 Then
                Return blnMedNoValidas
            End If

            If intHeight < 906 Then
                Return blnMedNoValidas
            End If

            If intTop > 5 Then
                Return blnMedNoValidas
            End If

            Return False
        Catch ex As Exception
            Return blnMedNoValidas
        End Try
    End Function

    Public Function ValidarMedidas() As Boolean
        Dim blnValidCrop As Boolean = False
        Try
            ' This branch always accepts. If the detected values fail the check, they are replaced
            ' with the fixed rectangle 235, 0, 2062, 915. The check's left limits of 150 to 260
            ' never reject here, because the branch already requires a left value from 151 to 239.
            If intLeft > 150 AndAlso intLeft < 240 Then
                If MedidasInCorrectasCheque(intLeft, intTop, intWidth, intHeight) Then
                    intLeft = 235
                    intTop = 0
                    intHeight = 915
                    intWidth = 2062
                End If
                blnValidCrop = True

            ElseIf intLeft > 775 AndAlso intLeft < 890 AndAlso intHeight > 1080 AndAlso intHeight < 1150 AndAlso intWidth > 700 AndAlso intWidth < 850 Then
                intLeft = 870
                ' Top is kept and height grows by top, so the bottom edge moves down. For example,
                ' top 20 and height 1100 become a height of 1120.
                intHeight = intHeight + intTop
                intWidth = 738
                blnValidCrop = True
            ElseIf intLeft > 889 AndAlso intLeft < 950 AndAlso intHeight > 1000 AndAlso intHeight < 1150 AndAlso intWidth < 750 AndAlso intWidth > 550 Then
                ' The remaining branches accept the detected rectangle unchanged.
                blnValidCrop = True
            ElseIf intLeft > 800 AndAlso intLeft < 890 AndAlso intHeight > 1250 AndAlso intHeight < 1350 AndAlso intWidth > 800 AndAlso intWidth < 870 Then
                blnValidCrop = True
            ElseIf intLeft > 500 AndAlso intLeft < 600 AndAlso intHeight > 800 AndAlso intHeight < 875 AndAlso intWidth > 1200 AndAlso intWidth < 1350 Then
                blnValidCrop = True
            End If

        Catch ex As Exception
        End Try
        Return blnValidCrop
    End Function
    ''' <summary>
    ''' Like the cheque check, this returns True when the rectangle is out of range, but it ignores
    ''' left.
    ''' </summary>
    Public Function MedidasInCorrectasDNIEnfundado(ByVal intLeft As Integer, ByVal intTop As Integer, ByVal intWidth As Integer, ByVal intHeight As Integer) As Boolean
        Dim blnMedNoValidas As Boolean
        Try
            blnMedNoValidas = True

            If intWidth < 700 Then
                Return blnMedNoValidas
            End If

            If intHeight < 1000 Then
                Return blnMedNoValidas
            End If

            If intTop > 5 Then
                Return blnMedNoValidas
            End If

            Return False
        Catch ex As Exception
            Return blnMedNoValidas
        End Try
    End Function
End Class
