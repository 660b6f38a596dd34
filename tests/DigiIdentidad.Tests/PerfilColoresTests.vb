''' <summary>
''' A colour profile file is listed only when it passes the profile schema the program carries.
''' </summary>
Public Class PerfilColoresTests

    Private Shared Function Perfil(cuerpo As String) As String
        Dim ruta = Path.Combine(Entorno.NuevaCarpeta(), "Perfil.xml")
        File.WriteAllText(ruta, "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf &
                          "<NtnColores xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"">" &
                          cuerpo & "</NtnColores>")
        Return ruta
    End Function

    <Fact>
    Public Sub UnPerfilGuardadoPasaElEsquema_YOtroArchivoNo()
        Dim esquema = Global.Lorvivex.DigiIdentidad.DigiIdentidad.My.Resources.EsqPerfilColores
        Dim utilidades As New UtilidadesXML()

        Dim guardado = Perfil("<Color_BackGorund_Cinta>#FF1E90FF</Color_BackGorund_Cinta><Color_ForeGorund_Cinta>#FFFFFFFF</Color_ForeGorund_Cinta>" &
                              "<Color_BackGorund_PanelDoc>#FFF0F0F0</Color_BackGorund_PanelDoc><NombrePerfil>Azul</NombrePerfil>")
        Assert.True(utilidades.ValidarContraEsquema(guardado, esquema))

        Assert.False(utilidades.ValidarContraEsquema(Perfil("<Color_Desconocido>#FF000000</Color_Desconocido>"), esquema))
        Dim otro = Path.Combine(Entorno.NuevaCarpeta(), "Otro.xml")
        File.WriteAllText(otro, "<ConfiguracionHotel><Activado>true</Activado></ConfiguracionHotel>")
        Assert.False(utilidades.ValidarContraEsquema(otro, esquema))
    End Sub

End Class
