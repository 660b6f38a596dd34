Imports System.Threading

''' <summary>
''' Printing a page through the print preview: the page loads on the calling (UI) thread's message
''' loop, so a print asked for while the previous page is still loading must not wait for it.
''' </summary>
Public Class ImpresionTests

    <Fact>
    Public Sub UnaSegundaImpresionMientrasCargaLaPrimeraNoBloqueaElHilo()
        Dim pagina = Path.Combine(Entorno.NuevaCarpeta(), "pagina.html")
        File.WriteAllText(pagina, "<html><body>Parte</body></html>")
        Dim segunda As Boolean = True

        Dim hilo As New Thread(Sub()
                                   Dim printer As New WebPagePrinter
                                   printer.Print(pagina)
                                   segunda = printer.Print(pagina)
                               End Sub)
        hilo.SetApartmentState(ApartmentState.STA)
        hilo.IsBackground = True
        hilo.Start()

        Assert.True(hilo.Join(10000))
        Assert.False(segunda)
    End Sub

End Class
