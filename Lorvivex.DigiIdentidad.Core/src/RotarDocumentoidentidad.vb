' Rotates one side of an identity document by 180 degrees and records that rotation on the
' document object. The constructor picks the side once through rotaranverso. RotarCara180Grados
' then acts on that side's image path and on the image ID the caller passes by reference.
Imports Lorvivex.DigiIdentidad.Core.ComponenteGdPicture

Friend Class RotarDocumentoidentidad

    Private Property _DNI As obmezaDocumentoIdentidad
    Private Property _RotarAnverso As Boolean

    ''' <summary>
    ''' Both arguments arrive as Object and are converted on assignment. DNI must be a
    ''' obmezaDocumentoIdentidad and rotaranverso must convert to Boolean, or construction throws.
    ''' </summary>
    Public Sub New(ByVal DNI As Object, ByVal rotaranverso As Object)
        _DNI = DNI
        _RotarAnverso = rotaranverso
    End Sub

    ''' <summary>
    ''' Returns ErrorImagen for an ID of 0, and General with the exception text on any throw.
    ''' Without a stored path, the image is rotated in place. With a path, obmezaRotarImagen does
    ''' the work; its ID and new path are copied back only when it reports Correcto. The rotation
    ''' field is set to 180, not added to.
    ''' </summary>
    Public Function RotarCara180Grados(ByRef ImageId As Integer) As Resultado
        Dim oResultado As New Resultado
        oResultado.Codigo = EResultado.Correcto
        Dim ficheroaabrir As String = ""
        Try
            If ImageId = 0 Then
                oResultado.Codigo = EResultado.ErrorImagen
                Return oResultado
            End If
            If _RotarAnverso Then
                ficheroaabrir = _DNI.RutaImagenAnverso
            Else
                ficheroaabrir = _DNI.RutaImagenReverso
            End If
            If String.IsNullOrEmpty(ficheroaabrir) Then
                oGdPictureImaging.Rotate(ImageId, System.Drawing.RotateFlipType.Rotate180FlipNone)
                If _RotarAnverso Then
                    _DNI.RotacionCaraA = 180
                Else
                    _DNI.RotacionCaraB = 180
                End If
            Else
                Dim oObmezaRotarImagen As New obmezaRotarImagen(ficheroaabrir)
                oObmezaRotarImagen._ImageId = ImageId
                oResultado = oObmezaRotarImagen.Rotar180Grados
                If oResultado.Codigo <> EResultado.Correcto Then
                    Return oResultado
                End If
                ImageId = oObmezaRotarImagen._ImageId
                If _RotarAnverso Then
                    _DNI.RutaImagenAnverso = oObmezaRotarImagen.sRutaCompleta
                    _DNI.RotacionCaraA = 180
                Else
                    _DNI.RutaImagenReverso = oObmezaRotarImagen.sRutaCompleta
                    _DNI.RotacionCaraB = 180
                End If
            End If
        Catch ex As Exception
            oResultado.Codigo = EResultado.General
            oResultado.Texto = ex.Message
        End Try
        Return oResultado
    End Function
End Class
