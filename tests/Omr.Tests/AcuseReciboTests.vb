Imports GdPicture9

Public Class AcuseReciboTests
    Implements IDisposable

    Private ReadOnly _carpeta As String = Path.Combine(Path.GetTempPath(), "omr-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _imaging As New GdPictureImaging()

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(_carpeta) Then Directory.Delete(_carpeta, True)
    End Sub

    ' The shipped models, copied to the output's AcuseRecibo folder, read as 021 reads them.
    Private Shared Function Modelo(omr As OMR, id As String) As AcuseRecibo
        omr.DataDirectory = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AcuseRecibo")
        Dim m = omr.LoadModels().Single(Function(f) f.Id = id)
        ' The data that the user gives before scanning; ValidarAcuseRecibo requires them.
        m.FechaResultado = New Date(2024, 3, 1)
        m.FechaEscaneo = New Date(2024, 3, 4)
        m.Notificador = "Notificador 1"
        m.Sede = "Central"
        Return m
    End Function

    ' Draws the receipt and reads it as a scanned image handed over by its GdPicture id.
    Private Function Leer(omr As OMR, m As AcuseRecibo, marcadas As IEnumerable(Of Casilla), codigo As String, dpiX As Single, dpiY As Single) As ReciboDibujado
        Dim recibo = Recibos.Dibujar(m, marcadas, codigo, dpiX, dpiY)
        Dim id = _imaging.CreateGdPictureImageFromBitmap(recibo.Imagen)
        Try
            Assert.True(omr.DoOMR(id, m), m.LastErrorMessage)
        Finally
            _imaging.ReleaseGdPictureImage(id)
            recibo.Imagen.Dispose()
        End Try
        Return recibo
    End Function

    Private Shared Sub AssertCasillas(recibo As ReciboDibujado, marcadas As IEnumerable(Of Casilla))
        For Each par In recibo.Interiores
            Dim leido = par.Key.Rectangulo
            Assert.True(Math.Abs(leido.X - par.Value.X) <= 2 AndAlso Math.Abs(leido.Y - par.Value.Y) <= 2 AndAlso
                        Math.Abs(leido.Right - par.Value.Right) <= 2 AndAlso Math.Abs(leido.Bottom - par.Value.Bottom) <= 2,
                        String.Format("{0}: dibujada en {1}, leída en {2}", par.Key.Etiqueta, par.Value, leido))
            Dim esperado = If(marcadas.Contains(par.Key), EstadoMarcaEnum.Marcada, EstadoMarcaEnum.NoMarcada)
            Assert.True(esperado = par.Key.EstadoMarca, String.Format("{0} ({1:0.00}): {2}", par.Key.Etiqueta, par.Key.PorcentajePintados, par.Key.EstadoMarca))
        Next
    End Sub

    <Fact>
    Public Sub DoOMR_EncuentraLasCasillasLeeElCodigoYValidaLasMarcas()
        Dim omr As New OMR(_carpeta, _imaging)
        Dim m = Modelo(omr, "General")
        ' Absent on the first visit, refused on the second.
        Dim marcadas = {m.Ausente1, m.Rehusado2}

        Dim recibo = Leer(omr, m, marcadas, "NOT2024000123", 300, 300)

        Assert.Equal(18, recibo.Interiores.Count)
        AssertCasillas(recibo, marcadas)
        Assert.Equal("NOT2024000123", m.CodigoBarras.Valor)
        Assert.Equal(Barcode1DReaderType.Barcode1DReaderCode128, m.CodigoBarras.TipoDetectado)
        Assert.True(m.OmrOk)
        Assert.Equal(String.Empty, m.LastErrorMessage)
        Assert.Equal(CasillaTypeEnum.Rehusado, m.Casillas.Resultado)
    End Sub

    <Fact>
    Public Sub DoOMR_DosMarcasEnUnaColumnaDaElErrorDelModelo()
        Dim omr As New OMR(_carpeta, _imaging)
        Dim m = Modelo(omr, "General")

        Leer(omr, m, {m.EntregadoDomicilio1, m.Fallecido1}, "NOT2024000124", 300, 300)

        Assert.True(m.OmrOk)
        Assert.Equal(CasillaTypeEnum.No_definida, m.Casillas.Resultado)
        Assert.Equal("Las casillas 'Entregado domicilio', 'Fallecido/a' son mutuamente excluyentes. Sólo debe marcar una de ellas por columna", m.LastErrorMessage)
    End Sub

    <Fact>
    Public Sub DoOMR_CasillasSueltasYCodigoConResolucionVerticalDistinta()
        ' 300 dpi across and 200 dpi down: vertical offsets are converted with the vertical resolution.
        Dim omr As New OMR(_carpeta, _imaging)
        Dim m = Modelo(omr, "Catastro")
        Dim entregado = m.Casillas.CasillasSueltas.Single(Function(f) f.TipoCasilla = CasillaTypeEnum.EntregadoEnLista)
        Dim marcadas As Casilla() = {m.Ausente1, m.Ausente2, entregado}

        Dim recibo = Leer(omr, m, marcadas, "CAT77", 300, 200)

        Assert.Equal(16, recibo.Interiores.Count)
        AssertCasillas(recibo, marcadas)
        Assert.Equal("CAT77", m.CodigoBarras.Valor)
        Assert.Equal(CasillaTypeEnum.EntregadoEnLista, m.Casillas.Resultado)
    End Sub

    <Fact>
    Public Sub Modelos_SinArchivoLosConocidos_YVanYVuelvenPorSaveModelsLoadModels()
        Dim omr As New OMR(_carpeta, _imaging)
        Dim conocidos = omr.LoadModels()
        Assert.Equal({"General", "TalaveraI", "TalaveraApremio", "Valteria8x8", "Valteria7x9", "Cuenca", "Catastro"}, conocidos.Select(Function(f) f.Id))

        conocidos.Single(Function(f) f.Id = "General").Name = "General (editado)"
        omr.SaveModels(conocidos)
        Dim leidos = omr.LoadModels()

        Assert.True(File.Exists(Path.Combine(_carpeta, "ModelosAcuseDeRecibo.xml")))
        Assert.Equal(conocidos.Select(Function(f) f.GetType()), leidos.Select(Function(f) f.GetType()))
        For i = 0 To conocidos.Count - 1
            Dim a = conocidos(i), b = leidos(i)
            Assert.Equal(a.Name, b.Name)
            Assert.Equal(a.Casillas.Filas.Select(Function(f) (f.CasillaIzqda.TipoCasilla, f.CasillaDcha.TipoCasilla, f.CasillaIzqda.Etiqueta)),
                         b.Casillas.Filas.Select(Function(f) (f.CasillaIzqda.TipoCasilla, f.CasillaDcha.TipoCasilla, f.CasillaIzqda.Etiqueta)))
            Assert.Equal(a.Casillas.CasillasSueltas.Select(Function(f) (f.TipoCasilla, f.DesplazamientoX, f.DesplazamientoY, f.AnchoCasilla)),
                         b.Casillas.CasillasSueltas.Select(Function(f) (f.TipoCasilla, f.DesplazamientoX, f.DesplazamientoY, f.AnchoCasilla)))
            Assert.Equal(a.Casillas.AnchuraMinimaCasilla_mm, b.Casillas.AnchuraMinimaCasilla_mm)
            Assert.Equal(a.CodigoBarras.TiposEsperados, b.CodigoBarras.TiposEsperados)
            Assert.Equal(a.CodigoBarras.Localizacion.DesplazamientoVerticalCodigoBarras_mm, b.CodigoBarras.Localizacion.DesplazamientoVerticalCodigoBarras_mm)
            Assert.Equal(a.CodigoBarras.DebajoDeCasillas, b.CodigoBarras.DebajoDeCasillas)
        Next
    End Sub

    Private Shared Function Validar(m As AcuseRecibo, ParamArray marcadas As Casilla()) As CasillaTypeEnum
        m.ResetearMarcas()
        For Each c In marcadas
            c.EstadoMarca = EstadoMarcaEnum.Marcada
        Next
        m.ValidarAcuseRecibo()
        Return m.Casillas.Resultado
    End Function

    <Fact>
    Public Sub Valteria8x8_ReglasPropias()
        Dim omr As New OMR(_carpeta, _imaging)
        Dim m = DirectCast(Modelo(omr, "Valteria8x8"), AcuseReciboValteria8x8)
        m.OmrOk = True
        m.CodigoBarras.Valor = "VAL123"

        ' Delivered at home on the first visit needs the "Entregado" box as well.
        Assert.Equal(CasillaTypeEnum.No_definida, Validar(m, m.EntregadoDomicilio1))
        Assert.Equal("Si se marca 'Entregado domicilio' la casilla 'Entregado' también debe marcarse", m.LastErrorMessage)
        Assert.Equal(CasillaTypeEnum.EntregadoDomicilio, Validar(m, m.EntregadoDomicilio1, m.EntregadoOficina))

        ' The mailbox notice never goes on the first visit.
        Assert.Equal(CasillaTypeEnum.No_definida, Validar(m, m.AvisoLlegadaBuzon1))
        Assert.Equal("La casilla 'Aviso llegada buzón' nunca se puede marcar en primera visita", m.LastErrorMessage)

        ' Absent twice, then collected at the office after the mailbox notice.
        Assert.Equal(CasillaTypeEnum.EntregadoEnLista, Validar(m, m.Ausente1, m.Ausente2, m.EntregadoOficina, m.AvisoLlegadaBuzon2))
    End Sub

End Class
