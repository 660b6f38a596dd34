Imports System.Threading
Imports Config = Lorvivex.DigiIdentidad.Core.Configuracion.Configuracion

''' <summary>
''' The outside integrations named in the configuration file (Config.xml): the external processing
''' of accepted documents and the verification program that receives their numbers.
''' </summary>
Public Class IntegracionTests
    Implements IDisposable

    Private Shared ReadOnly Secciones As String() = {"ObmezaDocumentoIdentidadExternalProcessing", "NtnDocumentoIdentidadExternalProcessing"}

    Public Sub New()
        Dim unused = Entorno.Carpeta
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each seccion In Secciones
            Config.CambiarClavePersonalizada(seccion, "Activated", String.Empty)
            Config.CambiarClavePersonalizada(seccion, "ClassName", String.Empty)
        Next
    End Sub

    <Fact>
    Public Sub LaIntegracionSeActivaConLaSeccionEscritaDeCualquieraDeSusDosFormas()
        Assert.False(FactoriaRepositorio.IntegracionEscanIdentidadActivada())

        For Each seccion In Secciones
            Config.CambiarClavePersonalizada(seccion, "Activated", "True")
            Config.CambiarClavePersonalizada(seccion, "ClassName", "Lorvivex.DigiIdentidad.Integracion.EscanIdentidad.Procesador")
            Assert.True(FactoriaRepositorio.IntegracionEscanIdentidadActivada(), seccion)
            Assert.False(FactoriaRepositorio.IntegracionNexoLorvivexActivada(), seccion)
            Dispose()
        Next
    End Sub

    <Fact>
    Public Sub LosNumerosDeLosDocumentosAceptadosLleganAlProgramaDeVerificacion()
        Dim programa = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "VerificadorSVED.exe")
        Dim registro = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "verificaciones.txt")
        File.Delete(registro)
        Config.CambiarClavePersonalizada("SVED", "RutaProgramaVerificacion", programa)

        Dim helper As New ValidarFoxIdHelper()
        helper.AnnadirDNI(New ntnDocumentoIdentidad With {.NumeroDocumento = "12345678Z"})
        helper.AnnadirDNI(New ntnDocumentoIdentidad With {.NumeroDocumento = "X1234567L"})
        helper.ProcesarLista()

        ' The program runs on its own: its record is read until both numbers are there.
        Dim lineas As String() = {}
        Dim limite = DateTime.Now.AddSeconds(30)
        While DateTime.Now < limite AndAlso lineas.Length < 2
            Thread.Sleep(200)
            Try
                If File.Exists(registro) Then lineas = File.ReadAllLines(registro)
            Catch ex As IOException
            End Try
        End While
        Assert.Equal({"12345678Z", "X1234567L"}, lineas.Select(Function(l) l.Split(ControlChars.Tab)(1)))
    End Sub

End Class
