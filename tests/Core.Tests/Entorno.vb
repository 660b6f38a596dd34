Imports System.Globalization
Imports System.Threading

' The engine keeps its settings and its images in shared module state: the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The engine's data as an installation leaves it: the DigiIdentidad folder shipped with the engine
''' copied to a private application-data folder (Mono's is XDG_CONFIG_HOME), the licence agent's
''' folders private too, and the Spanish culture of the machines the engine runs on.
''' </summary>
Friend Module Entorno
    Friend ReadOnly Raiz As String = Preparar()

    Private Function Preparar() As String
        Dim carpeta = Path.Combine(Path.GetTempPath(), "Core.Tests-" & Guid.NewGuid().ToString("N"))
        Dim datos = Path.Combine(carpeta, "config", "Lorvivex", "DigiIdentidad")
        Dim origen = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DigiIdentidad")
        For Each archivo In Directory.GetFiles(origen, "*", SearchOption.AllDirectories)
            Dim destino = Path.Combine(datos, archivo.Substring(origen.Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(destino))
            File.Copy(archivo, destino)
        Next
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(carpeta, "config"))
        Environment.SetEnvironmentVariable("APPDATA", Path.Combine(carpeta, "appdata"))
        Environment.SetEnvironmentVariable("ALLUSERSPROFILE", Path.Combine(carpeta, "allusers"))
        Directory.CreateDirectory(Path.Combine(carpeta, "appdata", "Lorvivex", "Licenses"))
        Directory.CreateDirectory(Path.Combine(carpeta, "allusers", "Lorvivex", "Licenses"))
        CultureInfo.DefaultThreadCurrentCulture = New CultureInfo("es-ES")
        Thread.CurrentThread.CurrentCulture = CultureInfo.DefaultThreadCurrentCulture
        Return carpeta
    End Function

    Friend ReadOnly Property Imaging As GdPicture9.GdPictureImaging
        Get
            Return ModComponenteGdPicture.oGdPictureImaging
        End Get
    End Property

    ''' <summary>
    ''' Saves a drawing as a 300 dpi TIFF file, as a scanner leaves it.
    ''' </summary>
    Friend Function Guardar(dibujo As Bitmap, nombre As String) As String
        Dim ruta = Path.Combine(Raiz, nombre)
        Dim imagen = Imaging.CreateGdPictureImageFromBitmap(dibujo)
        Imaging.SaveAsTIFF(imagen, ruta, GdPicture9.TiffCompression.TiffCompressionLZW)
        Imaging.ReleaseGdPictureImage(imagen)
        dibujo.Dispose()
        Return ruta
    End Function

    Friend Function Pagina(ancho As Integer, alto As Integer, fondo As Color) As Bitmap
        Dim dibujo As New Bitmap(ancho, alto)
        dibujo.SetResolution(300, 300)
        Using g = Graphics.FromImage(dibujo)
            g.Clear(fondo)
        End Using
        Return dibujo
    End Function

    ''' <summary>
    ''' Black text on a white band, at (x, y), the letters tam pixels high.
    ''' </summary>
    Friend Sub Escribir(dibujo As Bitmap, texto As String, x As Integer, y As Integer, tam As Single, Optional estilo As FontStyle = FontStyle.Regular)
        Using g = Graphics.FromImage(dibujo), fuente As New Font("DejaVu Sans", tam, estilo, GraphicsUnit.Pixel)
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
            Dim tamano = g.MeasureString(texto, fuente)
            g.FillRectangle(Brushes.White, x - 4, y - 2, tamano.Width + 8, tamano.Height + 4)
            g.DrawString(texto, fuente, Brushes.Black, x, y)
        End Using
    End Sub

    ''' <summary>
    ''' The ICAO 9303 check digit: weights 7, 3, 1; digits by value, letters A = 10 to Z = 35, "&lt;" 0.
    ''' </summary>
    Friend Function Digito(campo As String) As String
        Dim suma = 0
        For i = 0 To campo.Length - 1
            Dim c = campo(i)
            Dim valor = If(Char.IsDigit(c), AscW(c) - 48, If(c = "<"c, 0, AscW(c) - 55))
            suma += valor * {7, 3, 1}(i Mod 3)
        Next
        Return (suma Mod 10).ToString()
    End Function

    ''' <summary>
    ''' What the processing entry points do once the licence is granted (Procesar.ProcesarArchivo):
    ''' load the faces, measure the front, bring both to 300 dpi, take the type the size gives,
    ''' and read the document, which the reading may replace by a merged one.
    ''' </summary>
    Friend Function Leer(ByRef documento As ntnDocumentoIdentidad) As Resultado
        Dim caraA = Imaging.CreateGdPictureImageFromFile(documento.RutaImagenAnverso)
        Dim caraB = If(String.IsNullOrEmpty(documento.RutaImagenReverso), 0, Imaging.CreateGdPictureImageFromFile(documento.RutaImagenReverso))
        ModComponenteGdPicture.dAnchoCentimetros = Imaging.GetWidthInches(caraA) * 2.54
        ModComponenteGdPicture.dAltoCentimetros = Imaging.GetHeightInches(caraA) * 2.54
        Dim filtros As New ntnFiltrosImagen
        filtros.Ajustar_300Dpi(caraA)
        If caraB <> 0 Then filtros.Ajustar_300Dpi(caraB)
        documento.TipoDeDocumento = ModDetectarTipoDocumento.DetectarTipoPorTamaño(ModComponenteGdPicture.dAnchoCentimetros, ModComponenteGdPicture.dAltoCentimetros)
        Try
            Return ModProcesarDocumentos.ProcesarArchivo(documento, caraA, caraB)
        Finally
            Imaging.ReleaseGdPictureImage(caraA)
            If caraB <> 0 Then Imaging.ReleaseGdPictureImage(caraB)
        End Try
    End Function
End Module
