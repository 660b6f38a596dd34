' Finds the same two zones as Segmentador_DNI_CaraB on an image whose handle is set by SetImage,
' using one-pixel strips tested with WhiteHelper.EsBlanco. Segmentar locates the lower zone first
' and hands its Top to GetSegundoCuadrante as the lower bound of the data zone search. Unlike
' Segmentador_DNI_CaraB, CorreccionesAlLimiteInferior pushes the lower zone's bottom further down,
' and the margins differ. The data zone search also starts near the top of the image rather than
' at an eighth of its height.
Imports System.Drawing

Imports GdPicture9


Friend Class Segmentador_eDNI_CaraB
    Implements ISegmentador

    Public Property PunteroAImagen() As Integer Implements ISegmentador.PunteroAImagen
    Private Property _Imaging() As GdPictureImaging
    Private Property _WhiteHelper() As WhiteHelper

    Public Sub New(ByVal Imaging As GdPictureImaging)

        _Imaging = Imaging
        _WhiteHelper = New WhiteHelper(Imaging)

    End Sub

    Public Function Segmentar() As List(Of Cuadrante) Implements ISegmentador.Segmentar

        Dim Cuadrantes As New List(Of Cuadrante)

        Dim C1 = GetPrimerCuadrante()
        Cuadrantes.Add(C1)

        ' Order matters, because the second zone is searched above the first zone's Top.
        Dim C2 = GetSegundoCuadrante(C1.Top)
        Cuadrantes.Add(C2)

        Return Cuadrantes

    End Function

    Public Sub SetImage(ByVal PtrImage As Integer) Implements ISegmentador.SetImage
        PunteroAImagen = PtrImage
    End Sub

    Private Function GetPrimerCuadrante() As Cuadrante

        Dim C1 As New Cuadrante
        C1.DescriptionZone = "Cuadrante inferior de DNI, Zona ICAO"
        C1.PtrParentImage = PunteroAImagen

        Dim Height = _Imaging.GetHeight(PunteroAImagen)
        Dim Width = _Imaging.GetWidth(PunteroAImagen)

        Dim StartPos = CalculaTercioInferior(Height, Width)
        Dim LimiteInferior = CalculaLimiteInferior(Height, Width)

        Dim R As New Rectangle With {.X = 10, .Y = StartPos, .Height = 1, .Width = Width - 20}
        Dim LimiteSuperior = StartPos

        While _WhiteHelper.EsBlanco(R, 10, PunteroAImagen) And LimiteSuperior < Height - 10
            LimiteSuperior += 1
            R.Y += 1
        End While

        Dim LimiteIzquierdo = 40
        R = New Rectangle With {.X = LimiteIzquierdo, .Y = LimiteSuperior, .Height = (Height / 3) - 10, .Width = 1}
        While _WhiteHelper.EsBlanco(R, 10, PunteroAImagen) And LimiteIzquierdo < Width
            LimiteIzquierdo += 1
            R.X += 1
        End While


        ' C1.Left is 0 until it is set below, so this scan starts 3 pixels from the right edge and
        ' moves left until EsBlanco holds.
        Dim LimiteDerecho = Width - C1.Left - 3
        R = New Rectangle With {.X = LimiteDerecho, .Y = LimiteSuperior, .Height = (Height / 3) - 20, .Width = 1}
        While Not _WhiteHelper.EsBlanco(R, 15, PunteroAImagen) And R.X > 0
            R.X -= 1
            LimiteDerecho -= 1
        End While

        ' Turns the right edge into a width measured from LimiteIzquierdo, before Left is shifted
        ' 10 pixels.
        LimiteDerecho -= LimiteIzquierdo

        C1.Top = LimiteSuperior - 12
        C1.Left = LimiteIzquierdo - 10
        C1.Width = LimiteDerecho

        'Aplicando correción de altura para recuperar las lineas curvilíneas del margen inferior
        LimiteInferior = CorreccionesAlLimiteInferior(LimiteInferior, C1.Left, C1.Width)
        ' Height is taken after the correction, so it reaches from Top to the row returned by
        ' CorreccionesAlLimiteInferior; Left and Width must already be set, because that method
        ' scans between them.
        C1.Height = LimiteInferior - C1.Top

        If C1.Width < 0 Or C1.Height < 0 Then
            C1.Top = 0
            C1.Left = 0
            C1.Height = 0
            C1.Width = 0
        End If

        Return C1

    End Function

    Private Function GetSegundoCuadrante(ByVal TopeInferior As Integer) As Cuadrante

        Dim C1 As New Cuadrante
        C1.DescriptionZone = "Cuadrante de datos, eDNI cara B"
        C1.PtrParentImage = PunteroAImagen

        Dim Height = TopeInferior
        Dim Width = _Imaging.GetWidth(PunteroAImagen)

        ' The row scan starts 10 pixels from the top instead of at an eighth of TopeInferior, and
        ' moves down while EsBlanco holds, at most as far as TopeInferior.
        Dim StartPos = 10

        Dim R As New Rectangle
        With R
            .X = 0
            .Y = StartPos
            .Height = 1
            .Width = Width
        End With

        Dim LimiteSuperior = StartPos

        While _WhiteHelper.EsBlanco(R, 5, PunteroAImagen) And LimiteSuperior < TopeInferior
            LimiteSuperior += 1
            R.Y += 1
        End While

        Dim MargenIzquierdo = 10
        R = New Rectangle With {.X = MargenIzquierdo, .Y = LimiteSuperior, .Height = Height - LimiteSuperior, .Width = 1}
        Dim LimiteIzquierdo = MargenIzquierdo
        ' The column moves right from x 10 until EsBlanco holds, stopping 10 pixels short of the
        ' right edge.
        While Not _WhiteHelper.EsBlanco(R, 1, PunteroAImagen) And LimiteIzquierdo < Width - MargenIzquierdo
            LimiteIzquierdo += 1
            R.X += 1
        End While

        Dim LimiteDerecho = Width - C1.Left - 3
        R = New Rectangle With {.X = LimiteDerecho, .Y = LimiteSuperior, .Height = Height - LimiteSuperior - 30, .Width = 1}
        While Not _WhiteHelper.EsBlanco(R, 10, PunteroAImagen) And R.X > 0
            R.X -= 1
            LimiteDerecho -= 1
        End While

        ' Top goes 12 pixels above the found edge and Left 8 pixels left of it, while Width also
        ' subtracts 8; edges at 100 and 900 give Left 92, Width 792 and Right 884.
        C1.Top = LimiteSuperior - 12
        C1.Left = LimiteIzquierdo - 8
        C1.Height = Height - C1.Top
        C1.Width = LimiteDerecho - LimiteIzquierdo - 8

        If C1.Width < 0 Or C1.Height < 0 Then
            C1.Top = 0
            C1.Left = 0
            C1.Height = 0
            C1.Width = 0
        End If

        Return C1

    End Function

    ''' <summary>
    ''' Start row: two thirds of the height when height/width is below 0.73, otherwise 0.38 of the
    ''' width; a 900x560 image gives 373.
    ''' </summary>
    Private Function CalculaTercioInferior(ByVal height As Integer, ByVal width As Integer) As Integer

        Dim _proporcionAltoAncho = Math.Abs(height / width) - 0.5
        Dim _retval As Integer

        If _proporcionAltoAncho < 0.23 Then
            _retval = (height / 3) * 2
        Else
            _retval = width * 0.38
        End If

        Return _retval

    End Function

    ''' <summary>
    ''' Bottom limit, using the same test; CorreccionesAlLimiteInferior may still move it down. For
    ''' a 900x560 image it is 555.
    ''' </summary>
    Private Function CalculaLimiteInferior(ByVal height As Integer, ByVal width As Integer) As Integer

        Dim _proporcionAltoAncho = Math.Abs(height / width) - 0.5
        Dim _retval As Integer

        If _proporcionAltoAncho < 0.23 Then
            _retval = height - 5
        Else
            _retval = width * 0.55
        End If

        Return _retval

    End Function

    ''' <summary>
    ''' Moves a row spanning the zone's columns down from limiteInferior until EsBlanco holds or the
    ''' image bottom is reached, and returns that row. For example, if rows 600 to 607 fail EsBlanco
    ''' and row 608 passes, 608 is returned; if no row passes, the image height is returned.
    ''' </summary>
    Private Function CorreccionesAlLimiteInferior(ByVal limiteInferior As Integer, ByVal left As Integer, ByVal width As Integer) As Integer

        Dim _R As New Rectangle With {.X = left, .Y = limiteInferior, .Height = 1, .Width = width}
        Dim _height = _Imaging.GetHeight(PunteroAImagen)

        While Not _WhiteHelper.EsBlanco(_R, 15, PunteroAImagen) And _R.Y < _height
            _R.Y += 1
        End While

        Return _R.Y

    End Function

End Class
