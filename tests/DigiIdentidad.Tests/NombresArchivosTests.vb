''' <summary>
''' DeducirNombreReverso pairs a front image with its back image in the same folder: the file job
''' (ProcesarArchivoCommand) reads the document from both.
''' </summary>
Public Class NombresArchivosTests

    Private Shared Function Crear(carpeta As String, nombre As String) As String
        Dim ruta = Path.Combine(carpeta, nombre)
        File.WriteAllText(ruta, String.Empty)
        Return ruta
    End Function

    <Fact>
    Public Sub ElReversoDeUnAnversoAnvEsSuRev_SiExiste()
        Dim carpeta = Entorno.NuevaCarpeta()
        Dim anverso = Crear(carpeta, "90203882.anv.jpg")

        Assert.Equal(String.Empty, ModFuncionesNombresArchivos.DeducirNombreReverso(anverso))

        Dim reverso = Crear(carpeta, "90203882.rev.jpg")
        Assert.Equal(reverso, ModFuncionesNombresArchivos.DeducirNombreReverso(anverso))
    End Sub

    <Fact>
    Public Sub DeDosImagenesSeguidasDelEscanerCadaUnaEsElReversoDeLaOtra_YUnaSolaNoTieneReverso()
        Dim carpeta = Entorno.NuevaCarpeta()
        Dim primera = Crear(carpeta, "20240301_000001.jpg")

        Assert.Equal(String.Empty, ModFuncionesNombresArchivos.DeducirNombreReverso(primera))

        Dim segunda = Crear(carpeta, "20240301_000002.jpg")
        Assert.Equal(segunda, ModFuncionesNombresArchivos.DeducirNombreReverso(primera))
        Assert.Equal(primera, ModFuncionesNombresArchivos.DeducirNombreReverso(segunda))
    End Sub

    <Fact>
    Public Sub UnAnversoDeNombreCortoYSinParejaNoTieneReverso()
        Dim carpeta = Entorno.NuevaCarpeta()
        Dim anverso = Crear(carpeta, "7.jpg")

        Assert.Equal(String.Empty, ModFuncionesNombresArchivos.DeducirNombreReverso(anverso))
    End Sub

End Class
