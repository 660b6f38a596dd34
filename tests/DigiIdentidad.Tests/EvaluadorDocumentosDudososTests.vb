''' <summary>
''' The rules that send a processed document to the doubtful folder instead of saving it.
''' </summary>
Public Class EvaluadorDocumentosDudososTests

    Private ReadOnly evaluador As New EvaluadorDocumentosDudosos()

    Public Sub New()
        Dim unused = Entorno.Carpeta
    End Sub

    Private Shared Function Dni(numero As String, confianza As Integer) As ntnDocumentoIdentidad
        Return New ntnDocumentoIdentidad With {.TipoDeDocumento = ntnTipoDocumento.DNI, .NumeroDocumento = numero, .NumeroDocumentoConfianza = confianza}
    End Function

    ''' <summary>A receipt read by the OMR, delivered at home on the first visit.</summary>
    Private Shared Function AcuseLeido() As ntnDocumentoIdentidad
        Dim modelo = New OMR(Entorno.NuevaCarpeta()).GetKnowModels().Single(Function(m) m.Id = "General")
        modelo.Sede = "Central"
        modelo.Notificador = "A1"
        modelo.FechaResultado = New Date(2024, 3, 1)
        modelo.FechaEscaneo = New Date(2024, 3, 4)
        modelo.OmrOk = True
        modelo.CodigoBarras.Valor = "CB0001"
        modelo.CodigoBarras.IndiceConfianza = 100
        modelo.ResetearMarcas()
        modelo.EntregadoDomicilio1.EstadoMarca = EstadoMarcaEnum.Marcada
        Return New ntnDocumentoIdentidad With {.TipoDeDocumento = ntnTipoDocumento.AcuseRecibo, .NumeroDocumento = "CB0001", .ResultadoAcuseRecibo = modelo}
    End Function

    <Fact>
    Public Sub UnDocumentoDeIdentidadEsDudosoSinNumeroOConConfianzaMenorDe90()
        Assert.False(evaluador.EsDudoso(Dni("12345678Z", 90)))
        Assert.True(evaluador.EsDudoso(Dni("12345678Z", 89)))
        Assert.True(evaluador.EsDudoso(Dni(String.Empty, 100)))
    End Sub

    <Fact>
    Public Sub LosCodigosDeBarrasYLosDocumentosSinTipoSiempreSonDudosos()
        Assert.True(evaluador.EsDudoso(New ntnDocumentoIdentidad With {.TipoDeDocumento = ntnTipoDocumento.CodigoBarrasQR, .NumeroDocumento = "X", .NumeroDocumentoConfianza = 100}))
        Assert.True(evaluador.EsDudoso(New ntnDocumentoIdentidad With {.TipoDeDocumento = ntnTipoDocumento.Desconocido, .NumeroDocumento = "X", .NumeroDocumentoConfianza = 100}))
    End Sub

    <Fact>
    Public Sub UnAcuseEsDudosoSiElOmrFallaElCodigoNoEsFiableOLasMarcasNoDanResultado()
        Assert.False(evaluador.EsDudoso(AcuseLeido()))

        Dim sinOmr = AcuseLeido()
        sinOmr.ResultadoAcuseRecibo.OmrOk = False
        Assert.True(evaluador.EsDudoso(sinOmr))

        Dim codigoDudoso = AcuseLeido()
        codigoDudoso.ResultadoAcuseRecibo.CodigoBarras.IndiceConfianza = 99
        Assert.True(evaluador.EsDudoso(codigoDudoso))

        Dim sinMarcas = AcuseLeido()
        sinMarcas.ResultadoAcuseRecibo.ResetearMarcas()
        Assert.True(evaluador.EsDudoso(sinMarcas))
        Assert.Equal(CasillaTypeEnum.No_definida, sinMarcas.ResultadoAcuseRecibo.Casillas.Resultado)
    End Sub

End Class
