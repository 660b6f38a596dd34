Imports System.Drawing

REM --------------------------------------------------------
REM **
REM **     Tipos de Metodos basados en el análisis
REM **     de colores
REM **
REM --------------------------------------------------------
Class DetectarPorColores

    Public ImageIdOriginal As Integer

    REM --------------------------------------------------------
    REM **
    REM **       Inicializa la clase
    REM **
    REM --------------------------------------------------------
    Public Sub New(Puntero As Integer)
        ImageIdOriginal = Puntero
        MetodoDetecction = ""
    End Sub

    REM  Almacena los datos del Método
    Public MetodoDetecction As String = ""

    REM --------------------------------------------------------
    REM **
    REM **  Detecta la cara del Documento usando
    REM **  el método Histograma de colores   
    REM --------------------------------------------------------
    Public Function DetectarPorHistograma() As ntnTipoCarasDocumento

        Dim parsertipoCaraDoc As ntnTipoCarasDocumento = ntnTipoCarasDocumento.Desconocido
        Dim imgid As Integer = 0

        Dim histored(255) As Integer
        Dim histogreen(255) As Integer
        Dim histoblue(255) As Integer
        Dim histoalpha(255) As Integer
        Dim histoGray(255) As Integer

        Try

            ' Works on a clone so the conversion never alters the caller's image.
            imgid = oGdPictureImaging.CreateClonedGdPictureImage(Me.ImageIdOriginal)
            ' After the 216-colour conversion each channel holds only the six levels 0, 51, 102,
            ' 153, 204 and 255 (6 × 6 × 6 = 216). That is why the RGB thresholds read just those
            ' bins, and why the colours counted below use only those levels.
            Dim resUp8 = oGdPictureImaging.ConvertTo8Bpp216(imgid)

            ' A non-positive id means the clone failed, and a non-zero status means the conversion
            ' failed. Both give Desconocido.
            If imgid <= 0 Then Return parsertipoCaraDoc
            If resUp8 <> 0 Then Return parsertipoCaraDoc

            oGdPictureImaging.HistogramGetARGB(imgid, histoalpha, histored, histogreen, histoblue)
            oGdPictureImaging.HistogramGet8Bpp(imgid, histoGray)

            Dim modTipoCaras As New DetectarPorColoresHelper(histored, histogreen, histoblue)
            Dim modHistogram As New DetectarPorColoresHelperHistograma(histoGray)

            REM  DNIe - Autentica A
            Dim Resultado = modTipoCaras.EsDNieA()
            ' Checks run in this order and the first match wins, so moving one changes the type
            ' reported for images that pass several. The histogram helper returns 100 or 0 as
            ' Integer, and ElseIf treats any non-zero value as True.
            If Resultado = 100 Then
                parsertipoCaraDoc = ntnTipoCarasDocumento.eDNICaraA

            ElseIf modHistogram.EsDNieA() Then
                parsertipoCaraDoc = ntnTipoCarasDocumento.eDNICaraA

            ElseIf modTipoCaras.EsDNieB() = 100 Then
                parsertipoCaraDoc = ntnTipoCarasDocumento.eDNICaraB

            ElseIf modTipoCaras.EsDNiRojoClaro() = 100 OrElse modTipoCaras.EsDNiRojoA() = 100 Then
                parsertipoCaraDoc = ntnTipoCarasDocumento.DNICaraA

            REM  04/02 - Algoritmo basado en Histograma (Buscando Rojo fosforito) (DNI(A-Rojo))
            ElseIf modHistogram.EsDNiARojo Then
                parsertipoCaraDoc = ntnTipoCarasDocumento.DNICaraA

            ElseIf modHistogram.EsDNiBRojo() Then
                parsertipoCaraDoc = ntnTipoCarasDocumento.DNICaraB

                REM  02/02 - Algoritmo basado en Histograma  (Permiso de Residencia)
            ElseIf modHistogram.EsPermisoResidencia Then
                parsertipoCaraDoc = ntnTipoCarasDocumento.PermisoResidenciaCaraA

                REM 03/02 - Alogoritmo basado en Histograma (NIEA)
            ElseIf modHistogram.EsNIEA() Then
                parsertipoCaraDoc = ntnTipoCarasDocumento.NIECaraA

            ElseIf modTipoCaras.EsPermisoConducirB() = 100 Then
                parsertipoCaraDoc = ntnTipoCarasDocumento.permisoConducirB

            ElseIf modHistogram.EsPermisoConducirA() Then
                parsertipoCaraDoc = ntnTipoCarasDocumento.PermisoConducirA

                REM  Si llegamos hasta aqui
                REM  no hemos conseguido detectar la cara
            Else


                Dim LowBlue As Double = 0
                Dim LowRed As Double = 0
                Dim lowGreen As Double = 0
                Dim LowWhite As Double = 0
                Dim LowBlack As Double = 0

                LowBlue = oGdPictureImaging.CountColor(imgid, Color.FromArgb(&HFFCCFFFF))
                LowRed = oGdPictureImaging.CountColor(imgid, Color.FromArgb(&HFF99CCCC))
                LowWhite = oGdPictureImaging.CountColor(imgid, Color.FromArgb(&HFFFFFFFF)) REM  Blanco
                lowGreen = oGdPictureImaging.CountColor(imgid, Color.FromArgb(&HFF336699))
                LowBlack = oGdPictureImaging.CountColor(imgid, Color.FromArgb(&HFFFFCC99))

                Dim modNumeroColores As New DetectarPorColoresNumeroColor() With {
                    .NumColores = LowBlue,
                    .NumColores1 = LowRed,
                    .NumColores2 = lowGreen,
                    .NumColores3 = LowWhite,
                    .NumColores4 = LowBlack
                }
                parsertipoCaraDoc = modNumeroColores.DetectarPorNumeroColores()

            End If

        Catch ex As Exception

        Finally
            REM  Liberamos las imagen virtual
            If imgid > 0 Then oGdPictureImaging.ReleaseGdPictureImage(imgid)
        End Try


        ' Any exception is swallowed, so the result is whatever was assigned before it, or
        ' Desconocido if nothing was.
        Return parsertipoCaraDoc
    End Function

End Class
