Imports System.Runtime.InteropServices

' Image options of the documents' save and scan calls. The numbers follow the English facade's
' EnumImageFormats, EnumCompression and EnumImageColor, which pass their values straight across.
' The formats and compressions are named under the image utilities' namespace, the colour mode
' under this part's own.
Namespace Global.Lorvivex.ImageUtilities.Interfaces

    <Guid("A643FBDF-0B63-4C3C-8391-5159B766D9BF")>
    Public Enum EnumFormatosImagen As Integer
        TIFF = 0
        JPEG = 1
        BMP = 2
        GIF = 3
        J2K = 4
        JP2 = 5
        JBIG2 = 6
        PDF = 7
        PDFA = 8
        PNG = 9
        WMF = 10
        ''' <summary>One PDF file holding the document's faces.</summary>
        PDFUnico = 11
        ''' <summary>One PDF file with front and back side by side on one page.</summary>
        PDFPaginaUnica = 12
    End Enum

    <Guid("6D3C84B3-5E73-4D2D-8C3A-D333D47D2A01")>
    Public Enum EnumCompresion As Integer
        Ninguna = 0
        Nada = Ninguna
        Alta = 1
        Media = 2
        Baja = 3
    End Enum

End Namespace

<Guid("BA341D0B-9399-469F-A32A-8F69284FFB3E")>
Public Enum EnumColorImagen As Integer
    Color = 0
    EscalaGrises = 1
    BlancoyNegro = 2
    Monocromo = BlancoyNegro
    ConfiguracionEscaner = 3
End Enum
