' Stand-in for the DigiGen document manager (an outside program reached through COM). It keeps its
' records ("expedientes") as folders under DigiGen in the user's documents folder: one folder per
' record, named after the document number, with the filed documents in a subfolder per category.
Imports System.Runtime.InteropServices

Friend Module CarpetaDigiGen
    Friend Function CarpetaExpedientes() As String
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "DigiGen")
    End Function
End Module

''' <summary>Options of the DigiGen installation.</summary>
<ComVisible(True), ProgId("NtnDigiGen.ClsOpcDigiGen")>
Public Class ClsOpcDigiGen

    ''' <summary>The version of this assembly written as DigiGen writes it, for example 3-0-0.</summary>
    Public Function GetNumVersionDigiGenNtn() As String
        Dim version = GetType(ClsOpcDigiGen).Assembly.GetName().Version
        Return version.Major & "-" & version.Minor & "-" & version.Build
    End Function

    Public Function GetCarpetaImagenesNtn() As String
        Return CarpetaExpedientes()
    End Function

End Class

''' <summary>Records of scanned documents.</summary>
<ComVisible(True), ProgId("NtnDigiGen.ClsEscanDigiGen")>
Public Class ClsEscanDigiGen

    ''' <summary>
    ''' The folder of the record named after the document number, created if new, ending in the path
    ''' separator. The other arguments do not change the folder here.
    ''' </summary>
    Public Function ConstruirNombreNtn(ByVal numeroDocumento As String, ByVal campo2 As String, ByVal campo3 As String,
                                       ByVal opcion1 As Boolean, ByVal opcion2 As Boolean) As String
        Dim carpeta = Path.Combine(CarpetaExpedientes(), numeroDocumento)
        Directory.CreateDirectory(carpeta)
        Return carpeta & Path.DirectorySeparatorChar
    End Function

    ''' <summary>
    ''' Files a copy of the file in the record nombreExpediente, in the subfolder of its category
    ''' (for example Datos), replacing an earlier copy. True once filed.
    ''' </summary>
    Public Function ProcesarArchivoDigiGen(ByVal rutaArchivo As String, ByVal opcion1 As Boolean, ByVal opcion2 As Boolean,
                                           ByVal opcion3 As Boolean, ByVal opcion4 As Boolean, ByVal nombreExpediente As String,
                                           ByVal categoria As String, ByVal rutaOriginal As String, ByVal paginas As Integer) As Boolean
        Dim carpeta = Path.Combine(CarpetaExpedientes(), nombreExpediente, categoria)
        Directory.CreateDirectory(carpeta)
        File.Copy(rutaArchivo, Path.Combine(carpeta, Path.GetFileName(rutaArchivo)), True)
        Return True
    End Function

End Class
