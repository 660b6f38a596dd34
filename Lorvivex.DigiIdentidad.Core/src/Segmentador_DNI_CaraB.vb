' Finds two rectangular zones on the image whose handle is given to SetImage, scanning one-pixel
' rows and columns with WhiteHelper.EsBlanco. Segmentar first locates the lower zone, between a
' start row and a bottom limit chosen from the image's aspect ratio. It then passes that zone's
' top to GetSegundoCuadrante, which searches the area above it for the data zone. SetImage must be
' called before Segmentar, because every scan reads PunteroAImagen. A zone whose computed width or
' height is negative is returned as all zeros.
Imports System.Drawing

Imports GdPicture9

Friend Class Segmentador_DNI_CaraB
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

        ' Must follow the first zone, because its Top is the lower bound for the second search.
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

        ' A one-pixel-high row, 10 pixels in from each side, moves down from StartPos while
        ' EsBlanco holds, stopping 10 pixels above the bottom.
        Dim R As New Rectangle With {.X = 10, .Y = StartPos, .Height = 1, .Width = Width - 20}
        Dim LimiteSuperior = StartPos

        While _WhiteHelper.EsBlanco(R, 10, PunteroAImagen) And LimiteSuperior < Height - 10
            LimiteSuperior += 1
            R.Y += 1
        End While

        Dim LimiteIzquierdo = 40
        ' Height / 3 is a Double that is rounded on assignment; for a 601-pixel-high image the
        ' column is 190 pixels tall.
        R = New Rectangle With {.X = LimiteIzquierdo, .Y = LimiteSuperior, .Height = Height / 3 - 10, .Width = 1}
        While _WhiteHelper.EsBlanco(R, 10, PunteroAImagen) And LimiteIzquierdo < Width
            LimiteIzquierdo += 1
            R.X += 1
        End While


        ' C1.Left is still 0 here, so the scan starts 3 pixels from the right edge and moves left
        ' until EsBlanco holds or X reaches 0; subtracting LimiteIzquierdo afterwards turns that
        ' edge into a width.
        Dim LimiteDerecho = Width - C1.Left - 3
        R = New Rectangle With {.X = LimiteDerecho, .Y = LimiteSuperior, .Height = Height / 3 - 20, .Width = 1}
        While Not _WhiteHelper.EsBlanco(R, 15, PunteroAImagen) And R.X > 0
            R.X -= 1
            LimiteDerecho -= 1
        End While

        LimiteDerecho -= LimiteIzquierdo

        ' The 8-pixel margin shifts Top up and Left to the left, but Width is still measured from
        ' the unshifted left edge.
        C1.Top = LimiteSuperior - 8
        C1.Height = LimiteInferior - C1.Top
        C1.Left = LimiteIzquierdo - 8
        C1.Width = LimiteDerecho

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
        C1.DescriptionZone = "Cuadrante de datos, sin labels"
        C1.PtrParentImage = PunteroAImagen

        Dim Height = TopeInferior
        Dim Width = _Imaging.GetWidth(PunteroAImagen)


        Dim StartPos As Integer = Height / 8

        Dim R As New Rectangle With {.X = 0, .Y = StartPos, .Height = 1, .Width = Width}
        Dim LimiteSuperior = StartPos

        While _WhiteHelper.EsBlanco(R, 5, PunteroAImagen) And LimiteSuperior < TopeInferior
            LimiteSuperior += 1
            R.Y += 1
        End While

        ' Width / 8 makes LimiteIzquierdo a Double, and R.X gets its rounded value: a width of
        ' 1003 gives 125.375 and X 125. The column moves right until EsBlanco holds, going no
        ' further than 7/8 of the width.
        Dim LimiteIzquierdo = Width / 8
        R = New Rectangle With {.X = LimiteIzquierdo, .Y = LimiteSuperior, .Height = Height - LimiteSuperior, .Width = 1}
        While Not _WhiteHelper.EsBlanco(R, 1, PunteroAImagen) And LimiteIzquierdo < Width - Width / 8
            LimiteIzquierdo += 1
            R.X += 1
        End While


        Dim LimiteDerecho = Width - C1.Left - 3
        R = New Rectangle With {.X = LimiteDerecho, .Y = LimiteSuperior, .Height = Height - LimiteSuperior - 30, .Width = 1}
        While Not _WhiteHelper.EsBlanco(R, 10, PunteroAImagen) And R.X > 0
            R.X -= 1
            LimiteDerecho -= 1
        End While

        C1.Top = LimiteSuperior - 10
        C1.Left = LimiteIzquierdo + 8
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
    ''' Start row for the lower zone. The ratio is height/width minus 0.5, so the test is whether
    ''' height/width is below 0.73. A 1000x630 image (0.13) starts at two thirds of the height, 420;
    ''' a 1000x800 image (0.3) starts at 0.38 of the width, 380.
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
    ''' Bottom limit, using the same ratio test: 5 pixels above the bottom in the first case (625
    ''' for 1000x630), otherwise 0.55 of the width (550 for 1000x800).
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

End Class
