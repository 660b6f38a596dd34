Public Class ClsIniTests

    <Fact>
    Public Sub LeeYEscribeSeccionesYClavesDeUnArchivo()
        Dim ruta = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".ini")
        Try
            Dim ini As New ClsIni(ruta)
            ini.WriteEntry_Base("Scanning", "SaveFolder", "/tmp/scan")
            ini.WriteEntry_Base("Scanning", "ColorMode", "2")
            ini.WriteEntry_Base("Launch", "Label", "Perfil")
            ini.WriteEntry_Base("scanning", "colormode", "3")

            Assert.Equal("/tmp/scan", ini.ReadEntry_Base("SCANNING", "savefolder"))
            Assert.Equal("ninguno", ini.ReadEntry_Base("Scanning", "Format", "ninguno"))
            Assert.Equal({"SaveFolder", "/tmp/scan", "ColorMode", "3"}, ini.ReadSection_Base("Scanning"))
            Assert.Equal({"Scanning", "Launch"}, ini.ReadSections())
            Assert.True(ini.ExisteEntrada_Base("Launch", "Label"))

            ini.WriteEntry_Base("Scanning", "SaveFolder", Nothing)
            ini.DeleteSection_Base("Launch")

            Assert.Equal({"ColorMode", "3"}, ini.ReadSection_Base("Scanning"))
            Assert.False(ini.ExisteSeccion("Launch"))
            Assert.Equal("[Scanning]" & vbCrLf & "ColorMode=3" & vbCrLf, File.ReadAllText(ruta))
        Finally
            File.Delete(ruta)
        End Try
    End Sub

End Class
