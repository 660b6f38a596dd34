''' <summary>
''' Decides whether a rectangle of an image is essentially white. The public EsBlanco counts pixels
''' whose colour text equals opaque pure white. It returns True when the non-white share, as a
''' percentage, is below the tolerance. For example, a 10×10 area with 97 white pixels gives 3,
''' which is under a tolerance of 5, so True.
''' </summary>
Friend Class WhiteHelper
    Private Property _imaging As GdPicture9.GdPictureImaging

    Public Sub New(imaging As GdPicture9.GdPictureImaging)
        _imaging = imaging
    End Sub

    Private Function EsBlanco(c As System.Drawing.Color, pctgMinLuminosidadParaBlanco As Single) As Boolean
        Return c.GetBrightness >= pctgMinLuminosidadParaBlanco
    End Function

    Public Function EsBlanco(r As System.Drawing.Rectangle, PorcentajeTolerancia As Int32, ptrImage As Integer) As Boolean
        Dim contadorblancos As Integer = 0
        For fila As Integer = r.Top To r.Top + r.Height - 1
            For columna As Integer = r.Left To r.Left + r.Width - 1
                If _imaging.PixelGetColor(ptrImage, columna, fila).ToString() = "Color [A=255, R=255, G=255, B=255]" Then
                    contadorblancos += 1
                End If
            Next
        Next
        Return ((r.Height * r.Width - contadorblancos) * 100) / (r.Height * r.Width) < PorcentajeTolerancia
    End Function
End Class
