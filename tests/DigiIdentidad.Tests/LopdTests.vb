Imports Lorvivex.DigiIdentidad.Hoteles
Imports Lorvivex.DigiIdentidad.LOPD

''' <summary>
''' The RTF forms filled from a document: the guests' check-in form (hotel register, version 2)
''' and the data-protection consent printed after a document is accepted.
''' </summary>
Public Class LopdTests

    Public Sub New()
        Dim unused = Entorno.Carpeta
    End Sub

    Private Shared Function Huesped() As ntnDocumentoIdentidad
        Return New ntnDocumentoIdentidad With {
            .NumeroDocumento = "12345678Z", .TipoDeDocumento = ntnTipoDocumento.DNI,
            .NombrePropio = "JOSÉ", .NombreApellidoPrimero = "MUÑOZ", .NombreApellidoSegundo = "GARCÍA",
            .Sexo = ntnSexo.Femenino, .FechaNacimiento = "24/01/1980", .Nacion = "ESPAÑA",
            .Domicilio = "C/ MAYOR {1}", .Localidad = "TOLEDO", .Provincia = "TOLEDO"}
    End Function

    <Fact>
    Public Sub ElParteDeEntradaSeRellenaConElHuespedYElEstablecimiento_SinTocarLaPlantilla()
        Dim plantilla = New ControlHoteles().ExtraerDocumentoPrueba()
        Dim original = File.ReadAllText(plantilla)
        Dim valores As New Dictionary(Of String, String)
        ParseIntnDocumentoIdentidad.ParseToValueDictionary(Huesped(), valores)
        ParseCustomValue.ParseToValueDictionary("###CIF###", "B12345678", valores)
        ParseCustomValue.ParseToValueDictionary("###NOMBREESTABLECIMIENTO###", "HOSTAL PEÑA", valores)
        ParseCustomValue.ParseToValueDictionary("###MUNICIPIOESTABLECIMIENTO###", "Toledo", valores)
        ParseCustomValue.ParseToValueDictionary("###PROVINCIAESTABLECIMIENTO###", Nothing, valores)
        ParseCustomValue.ParseToValueDictionary("###PARTENUM###", "042-17", valores)
        ParseCustomValue.ParseToValueDictionary("###FECHAENTRADA###", "01032024", valores)

        Dim parte As New LOPD_Document(plantilla)
        parte.ReplaceDocumentValues(valores)
        parte.SaveDocument()

        Dim relleno = File.ReadAllText(parte.RutaDocumentoGuardado)
        Assert.DoesNotContain("###", relleno)
        Assert.Contains("{\b N\'famero de documento:} 12345678Z\par", relleno)
        Assert.Contains("{\b Primer apellido:} MU\u209?OZ\par", relleno)
        Assert.Contains("{\b Sexo:} Femenino\par", relleno)
        Assert.Contains("{\b Domicilio:} C/ MAYOR \{1\}, TOLEDO (TOLEDO)\par", relleno)
        Assert.Contains("{\b Establecimiento:} HOSTAL PE\u209?A\par", relleno)
        Assert.Contains("{\b Provincia:} \par", relleno)
        Assert.Contains("{\b N\'ba de parte:} 042-17\par", relleno)
        Assert.Equal(original, File.ReadAllText(plantilla))
    End Sub

    <Fact>
    Public Sub ElConsentimientoUsaLaPlantillaDelUsuario_OLaSencillaSiNoHay()
        Dim carpeta = Entorno.NuevaCarpeta()
        Dim controlador As New ControladorLOPD(carpeta)

        Dim consentimiento = File.ReadAllText(controlador.RellenarDocumento(Huesped()).RutaDocumentoGuardado)
        Assert.Contains("D./D\'aa JOS\u201? MU\u209?OZ GARC\u205?A, con documento n\'famero 12345678Z,", consentimiento)
        Assert.Contains("Fecha: " & Date.Today.ToString("dd/MM/yyyy") & "\par", consentimiento)
        Assert.True(File.Exists(controlador.RutaPlantilla))

        File.WriteAllText(controlador.RutaPlantilla, "{\rtf1 ###NACION### ###NUMERODOCUMENTO###\par}")
        Assert.Equal("{\rtf1 ESPA\u209?A 12345678Z\par}", File.ReadAllText(controlador.RellenarDocumento(Huesped()).RutaDocumentoGuardado))
    End Sub

End Class
