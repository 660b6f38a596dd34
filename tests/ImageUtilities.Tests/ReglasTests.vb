Imports AForge
Imports Lorvivex.ImageUtilities.Configuracion
Imports Lorvivex.ImageUtilities.Interfaces
Imports Lorvivex.ImageUtilities.Interfaces.DataItems

''' <summary>
''' The rules the page-splitting job rests on: fitting a document's corners and matching its
''' measured size against the known sizes.
''' </summary>
Public Class ReglasTests

    ''' <summary>
    ''' Edge points of a slightly skewed quadrilateral (a tilted scan), as a 3-pixel band around
    ''' each side, and reference corners 15 px inside the true ones (as from rounded corners). The
    ''' corners come from the fitted sides, forced into a rectangle that keeps the longer side.
    ''' </summary>
    <Fact>
    Public Sub HallarEsquinas_AjustaLosBordesYFuerzaUnRectangulo()
        Dim verdaderas As New List(Of IntPoint) From {New IntPoint(100, 100), New IntPoint(700, 130), New IntPoint(690, 520), New IntPoint(95, 500)}
        Dim raster = ImageUtilitiesFactory.NewUtlRaster()
        Dim puntos As New List(Of IntPoint)
        For i As Integer = 0 To 3
            For Each p In raster.RasterLine(verdaderas(i), verdaderas((i + 1) Mod 4))
                For d As Integer = -1 To 1
                    puntos.Add(New IntPoint(p.X + d, p.Y))
                    puntos.Add(New IntPoint(p.X, p.Y + d))
                Next
            Next
        Next
        Dim centro As New IntPoint(396, 312)
        Dim referencia = ImageUtilitiesFactory.NewEsquinas(verdaderas.Select(Function(p) New IntPoint(p.X + System.Math.Sign(centro.X - p.X) * 15, p.Y + System.Math.Sign(centro.Y - p.Y) * 15)).ToList())

        Dim esquinas = ImageUtilitiesFactory.NewCalcularEsquinas(New Recortar()).HallarEsquinas(puntos, referencia)

        Assert.True(ImageUtilitiesFactory.NewAngulos(esquinas).TodosRectos(1), esquinas.ToString())
        ' The left side is the longer of the pair nearer to parallel, so it is kept as fitted.
        Assert.InRange(esquinas.Esquina11.DistanceTo(verdaderas(0)), 0, 2)
        Assert.InRange(esquinas.Esquina21.DistanceTo(verdaderas(3)), 0, 2)
    End Sub

    ''' <summary>
    ''' Edge points all on one row, split by Y: both halves have the same centre, so its ends are
    ''' pushed one unit apart on Y, as ends with equal X are when splitting by X.
    ''' </summary>
    <Fact>
    Public Sub CalcularRectaMedia_PuntosEnUnaFilaDivididosPorY_DaLaVerticalPorSuCentro()
        Dim puntos As New List(Of IntPoint) From {New IntPoint(5, 10), New IntPoint(9, 10)}

        Dim recta = ImageUtilitiesFactory.NewUtlGeometria().CalcularRectaMedia(puntos, False)

        Assert.True(recta.IsVertical)
        Assert.Equal(7.0F, recta.Intercept)
    End Sub

    <Fact>
    Public Sub IdentificarEnMm_ReconoceElTamañoEnCualquierOrientacionYRechazaElExceso()
        Dim conf As New Config()
        conf.TamañosConocidosPersonalizados.Add(New TamañoConocido With {.Descripcion = "DNI", .LadoLargoMm = 86, .LadoCortoMm = 54})
        Dim tamaños = ImageUtilitiesFactory.NewUtlTamañosConocidos(300, conf)

        Assert.Equal("DNI", tamaños.IdentificarEnMm(86, 54)?.Descripcion)
        Assert.Equal("DNI", tamaños.IdentificarEnMm(54, 84)?.Descripcion)
        ' Beyond every known size the excess is penalised, so nothing reaches the threshold.
        Assert.Null(tamaños.IdentificarEnMm(120, 80))
    End Sub

End Class
