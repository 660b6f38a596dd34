' Stand-in for the update server that the update agent (006) reads (it cannot be had): serves the
' files of one folder, the version XML that Updater.xml's XMLCOMPROBACION names and the installer
' that XML names, over HTTP on 127.0.0.1. Nothing is made up: a file that is not in the folder is a 404.
'   mono UpdateServer.exe <folder> [port]      (port 8765 by default, the one in 006's Updater.xml)
Public Class ServidorDeActualizaciones
    Implements IDisposable

    Private ReadOnly _Carpeta As String
    Private ReadOnly _Escucha As New HttpListener

    Public Sub New(carpeta As String, puerto As Integer)
        _Carpeta = carpeta
        _Escucha.Prefixes.Add("http://127.0.0.1:" & puerto & "/")
        _Escucha.Start()
        _Escucha.BeginGetContext(AddressOf Atender, Nothing)
    End Sub

    Private Sub Atender(peticion As IAsyncResult)
        Dim contexto As HttpListenerContext
        Try
            contexto = _Escucha.EndGetContext(peticion)
        Catch ex As Exception
            Return ' parado
        End Try
        _Escucha.BeginGetContext(AddressOf Atender, Nothing)
        Dim archivo = Path.Combine(_Carpeta, Path.GetFileName(Uri.UnescapeDataString(contexto.Request.Url.AbsolutePath)))
        Using respuesta = contexto.Response
            If File.Exists(archivo) Then
                Dim datos = File.ReadAllBytes(archivo)
                respuesta.ContentLength64 = datos.Length
                respuesta.OutputStream.Write(datos, 0, datos.Length)
            Else
                respuesta.StatusCode = 404
            End If
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _Escucha.Close()
    End Sub
End Class

Module Programa
    Sub Main(args As String())
        Dim puerto = If(args.Length > 1, CInt(args(1)), 8765)
        Using New ServidorDeActualizaciones(args(0), puerto)
            Console.WriteLine("Sirviendo {0} en http://127.0.0.1:{1}/", args(0), puerto)
            Threading.Thread.Sleep(Threading.Timeout.Infinite)
        End Using
    End Sub
End Module
