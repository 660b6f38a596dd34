''' <summary>
''' Acknowledgements of receipt: the name the scanner path gives each scanned receipt, the date the
''' folder path reads back from it, and the CSV line each stored receipt adds to its office's file.
''' </summary>
Public Class AcuseReciboTests

    Public Sub New()
        Dim unused = Entorno.Carpeta
    End Sub

    Private Shared Function Recibo(sede As String, notificador As String, resultado As CasillaTypeEnum) As AcuseRecibo
        Dim modelo = New OMR(Entorno.NuevaCarpeta()).GetKnowModels().Single(Function(m) m.Id = "General")
        modelo.Sede = sede
        modelo.Notificador = notificador
        modelo.FechaResultado = New Date(2024, 3, 1)
        modelo.FechaEscaneo = New Date(2024, 3, 4)
        modelo.Casillas.Resultado = resultado
        Return modelo
    End Function

    <Fact>
    Public Sub ElNombreQueRecibeUnAcuseEscaneadoDevuelveSuFechaDeResultado()
        Dim helper As New AcuseReciboHelper()
        Dim nombre = helper.BuildFileName(New Date(2024, 3, 1), New Date(2024, 3, 4), "7")
        Dim documento As New ntnDocumentoIdentidad With {.RutaImagenAnverso = Path.Combine(Entorno.Carpeta, "Central", "A1", nombre)}

        Assert.Equal("20240301_20240304_007.jpg", nombre)
        Assert.Equal(New Date?(New Date(2024, 3, 1)), helper.ExtractorFecha.ExtraerFecha(documento))
    End Sub

    <Fact>
    Public Sub LosNotificadoresDeUnaSedeSonSusCarpetasANumero_AunqueLaRutaTengaOtraCarpetaANumero()
        Dim sede = Path.Combine(Entorno.NuevaCarpeta(), "A2024", "Central")
        Directory.CreateDirectory(Path.Combine(sede, "A1"))
        Directory.CreateDirectory(Path.Combine(sede, "Procesados"))
        Dim cargador As New AcuseReciboCargadorDeNotificadores(New AcuseReciboCargadorDeSedes())

        Assert.Equal({"A1"}, cargador.CargarNotificadoresPorPathSedeSede(sede))
    End Sub

    <Fact>
    Public Sub SinFechaValidaAlPrincipioDelNombreNoHayFecha()
        Dim extractor As New AcuseReciboExtractorFechaArchivo()
        Dim conNombre = Function(nombre As String) New ntnDocumentoIdentidad With {.RutaImagenAnverso = Path.Combine(Entorno.Carpeta, nombre)}

        Assert.Null(extractor.ExtraerFecha(conNombre("20241301_20240304_007.jpg")))
        Assert.Null(extractor.ExtraerFecha(conNombre("20240301.jpg")))
        Assert.Null(extractor.ExtraerFecha(New ntnDocumentoIdentidad()))
    End Sub

    <Fact>
    Public Sub CadaAcuseAnadeUnaLineaAlCsvDelDiaDeSuSede_YLosDudososVanALaCarpetaDeLaSede()
        Dim carpetaCsv = Entorno.NuevaCarpeta()
        OpcionesCarpetas.Default.PathCarpetaCSV = carpetaCsv
        Dim generador As New AcuseReciboGeneradorCSV()
        Dim primero As New ntnDocumentoIdentidad With {.NumeroDocumento = "CB0001", .ResultadoAcuseRecibo = Recibo("Central", "A1", CasillaTypeEnum.EntregadoDomicilio)}
        Dim segundo As New ntnDocumentoIdentidad With {.NumeroDocumento = "CB0002", .ResultadoAcuseRecibo = Recibo("Central", "A2", CasillaTypeEnum.Rehusado)}

        generador.GenerarCSV(primero)
        generador.GenerarCSV(segundo)
        generador.GenerarCSV(segundo, dudoso:=True)

        Dim nombre = "Central_" & DateTime.Now.ToString("dd_MM_yyyy") & ".csv"
        Assert.Equal({"Central;A1;01;CB0001;20240301;20240304", "Central;A2;06;CB0002;20240301;20240304"},
                     File.ReadAllLines(Path.Combine(carpetaCsv, nombre)))
        Assert.Equal({"Central;A2;06;CB0002;20240301;20240304"}, File.ReadAllLines(Path.Combine(carpetaCsv, "Central", nombre)))
    End Sub

    <Fact>
    Public Sub UnAcuseSinFechaNoDejaElCsvAbierto_YElSiguienteAnadeSuLinea()
        Dim carpetaCsv = Entorno.NuevaCarpeta()
        OpcionesCarpetas.Default.PathCarpetaCSV = carpetaCsv
        Dim generador As New AcuseReciboGeneradorCSV()
        Dim sinFecha As New ntnDocumentoIdentidad With {.NumeroDocumento = "CB0001", .ResultadoAcuseRecibo = Recibo("Central", "A1", CasillaTypeEnum.EntregadoDomicilio)}
        sinFecha.ResultadoAcuseRecibo.FechaResultado = Nothing
        Dim conFecha As New ntnDocumentoIdentidad With {.NumeroDocumento = "CB0002", .ResultadoAcuseRecibo = Recibo("Central", "A2", CasillaTypeEnum.Rehusado)}

        Record.Exception(Sub() generador.GenerarCSV(sinFecha))
        generador.GenerarCSV(conFecha)

        Dim nombre = "Central_" & DateTime.Now.ToString("dd_MM_yyyy") & ".csv"
        Assert.Equal({"Central;A2;06;CB0002;20240301;20240304"}, File.ReadAllLines(Path.Combine(carpetaCsv, nombre)))
    End Sub

End Class
