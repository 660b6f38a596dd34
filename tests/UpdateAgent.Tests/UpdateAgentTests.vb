' The agent keeps its per-user folder under ApplicationData (XDG_CONFIG_HOME under Mono), its
' ConfigActualizaciones.xml in a module read once per process, and the licence agent (019) its folders
' under APPDATA/ALLUSERSPROFILE: all are pointed at a temporary folder before first use.
Public Class UpdateAgentTests
    Implements IDisposable

    Private Shared ReadOnly Raiz As String = PrepararCarpetas()
    Private ReadOnly _Publicado As String = Path.Combine(Raiz, Guid.NewGuid().ToString("N"))
    Private ReadOnly _Puerto As Integer = PuertoLibre()
    Private ReadOnly _Servidor As UpdateServer.ServidorDeActualizaciones
    Private ReadOnly _Ajustes As String
    Private ReadOnly _Registro As String = Path.Combine(Raiz, Guid.NewGuid().ToString("N") & ".log")

    Private Shared Function PrepararCarpetas() As String
        Dim carpeta = Path.Combine(Path.GetTempPath(), "UpdateAgent.Tests-" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(carpeta, "config"))
        Environment.SetEnvironmentVariable("APPDATA", Path.Combine(carpeta, "appdata"))
        Environment.SetEnvironmentVariable("ALLUSERSPROFILE", Path.Combine(carpeta, "allusers"))
        Directory.CreateDirectory(Path.Combine(carpeta, "appdata", "Lorvivex", "Licenses"))
        Directory.CreateDirectory(Path.Combine(carpeta, "allusers", "Lorvivex", "Licenses"))
        Dim usuario = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Lorvivex", "DigiIdentidad")
        Directory.CreateDirectory(usuario)
        File.Copy(Path.Combine(AppContext.BaseDirectory, "ConfigActualizaciones.xml"), Path.Combine(usuario, "ConfigActualizaciones.xml"))
        Return carpeta
    End Function

    Private Shared Function PuertoLibre() As Integer
        Dim escucha As New Sockets.TcpListener(IPAddress.Loopback, 0)
        escucha.Start()
        PuertoLibre = CType(escucha.LocalEndpoint, IPEndPoint).Port
        escucha.Stop()
    End Function

    Public Sub New()
        Directory.CreateDirectory(_Publicado)
        _Servidor = New UpdateServer.ServidorDeActualizaciones(_Publicado, _Puerto)
        ' Updater.xml where the agent keeps it for this user (the shared one for an administrator,
        ' i.e. root under Mono), made afresh from the template; it points at the stand-in server and at
        ' a program that records how the agent starts the updater.
        Dim agente = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(ntnActualizador)), ntnActualizador)
        _Ajustes = agente.ObtenerArchivoActualizacion()
        File.Delete(_Ajustes)
        agente.ObtenerArchivoActualizacion()
        Dim actualizador = Path.Combine(_Publicado, "actualizador.sh")
        File.WriteAllText(actualizador, "#!/bin/sh" & vbLf & "echo ""$@"" >> """ & _Registro & """" & vbLf)
        Process.Start("chmod", "+x """ & actualizador & """").WaitForExit()
        Dim xml As New XmlDocument
        xml.Load(_Ajustes)
        xml.DocumentElement("XMLCOMPROBACION").InnerText = "http://127.0.0.1:" & _Puerto & "/version.xml"
        xml.DocumentElement("RUTAACTUALIZADOR").InnerText = actualizador
        xml.Save(_Ajustes)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _Servidor.Dispose()
        File.Delete(_Ajustes)
    End Sub

    ''' Publishes an installer and the version XML that names it; returns the installer's MD5.
    Private Function Publicar(version As String, Optional hash As String = Nothing) As String
        Dim instalador = Text.Encoding.UTF8.GetBytes("instalador " & version)
        File.WriteAllBytes(Path.Combine(_Publicado, "Setup.exe"), instalador)
        Dim md5 = Huella(instalador)
        File.WriteAllText(Path.Combine(_Publicado, "version.xml"),
            "<ACTUALIZACION><FICHERO>http://127.0.0.1:" & _Puerto & "/Setup.exe</FICHERO><VERSION>" & version & "</VERSION>" &
            "<HASH>" & If(hash, md5) & "</HASH><FECHA>20240315</FECHA><DESCRIPCION>prueba</DESCRIPCION><ESPERARTERMINAR>True</ESPERARTERMINAR></ACTUALIZACION>")
        Return md5
    End Function

    Private Shared Function Huella(datos As Byte()) As String
        Return BitConverter.ToString(MD5.Create().ComputeHash(datos)).Replace("-", "").ToLower()
    End Function

    Private Function Descargado() As String
        Dim xml As New XmlDocument
        xml.Load(_Ajustes)
        Return Path.Combine(xml.DocumentElement("DIRECTORIODESCARGA").InnerText, "Setup.exe")
    End Function

    <Fact>
    Public Sub ANewerVersionIsFoundDownloadedWithItsHashAndHandedToTheUpdater()
        Dim md5 = Publicar("6.1.0")
        Dim agente As New ntnActualizador()

        Assert.Equal(EResultadoActualizador.RC_OK, agente.ComprobarVersion().Codigo)
        Assert.Equal("6.1.0", agente.Actualizador.Actualizacion.Version)
        Assert.Equal(EResultadoActualizador.Correcto, agente.ActualizarVersion().Codigo)

        Dim instalador = Descargado()
        Assert.Equal(md5, Huella(File.ReadAllBytes(instalador)))
        ' The updater (005) gets the installer, waits for the program to end (ESPERARTERMINAR) and restarts it.
        For i = 1 To 100
            If File.Exists(_Registro) Then Exit For
            Threading.Thread.Sleep(50)
        Next
        Assert.Equal(instalador & " True True False", File.ReadAllText(_Registro).Trim())
    End Sub

    <Fact>
    Public Sub TheInstalledVersionIsNoUpdate()
        Publicar("6.0.0")
        Assert.Equal(EResultadoActualizador.RC_NOT_DS_ACT, New ntnActualizador().ComprobarVersion().Codigo)
    End Sub

    <Fact>
    Public Sub AnInstallerWithAnotherHashIsRefusedAndNotRun()
        Publicar("6.1.0", hash:="00000000000000000000000000000000")
        Dim resultado = New ntnActualizador().ActualizarVersion()

        Assert.Equal(EResultadoActualizador.General, resultado.Codigo)
        Assert.Equal("El archivo descargado no coincide con el de la actualización", resultado.Texto)
        Assert.False(File.Exists(Descargado()))
        Threading.Thread.Sleep(300)
        Assert.False(File.Exists(_Registro))
    End Sub

    <Fact>
    Public Sub ANewMajorVersionNeedsTheLicenceWhichIsRefused()
        Publicar("7.0.0")
        Dim agente As New ntnActualizador()

        Assert.Equal(EResultadoActualizador.RC_NOT_PERMISO_LICENCIA, agente.ComprobarVersion().Codigo)
        Assert.Equal(0, Configuracion.Configuracion.GetActualizacionesAutomaticas())
        Configuracion.Configuracion.SetActualizacionesAutomaticas(1)
    End Sub

    <Fact>
    Public Sub TheSharedSettingsBringLaterDatesShorterPeriodsAndHigherVersions()
        Dim comun = Path.Combine(_Publicado, "comun.xml")
        Dim propio = Path.Combine(_Publicado, "propio.xml")
        File.WriteAllText(comun, "<A><XMLCOMPROBACION>http://otro/v.xml</XMLCOMPROBACION><ULTIMACOMPROBACION>20240310</ULTIMACOMPROBACION><PERIODOESPERA>3</PERIODOESPERA><PERIODOMAXIMO>60</PERIODOMAXIMO><VERSION>6.10</VERSION></A>")
        File.WriteAllText(propio, "<A><XMLCOMPROBACION>http://uno/v.xml</XMLCOMPROBACION><ULTIMACOMPROBACION>20240301</ULTIMACOMPROBACION><PERIODOESPERA>7</PERIODOESPERA><PERIODOMAXIMO>30</PERIODOMAXIMO><VERSION>6.9</VERSION></A>")
        ' A user who is no administrator keeps their own copy, brought forward from the shared one
        ' (ObtenerArchivoActualizacion; as root under Mono the shared file is used directly).
        Dim agente = Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(ntnActualizador))
        Dim valores As Object() = {comun, "", "", "", "", "", "", "", ""}
        GetType(ntnActualizador).GetMethod("obtenerDatosXMLConf", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(agente, valores)
        valores(0) = propio
        GetType(ntnActualizador).GetMethod("sustituirDatosXMLConf", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(agente, valores)

        Dim xml As New XmlDocument
        xml.Load(propio)
        Assert.Equal("http://otro/v.xml", xml.DocumentElement("XMLCOMPROBACION").InnerText)
        Assert.Equal("20240310", xml.DocumentElement("ULTIMACOMPROBACION").InnerText)
        Assert.Equal("3", xml.DocumentElement("PERIODOESPERA").InnerText)
        Assert.Equal("30", xml.DocumentElement("PERIODOMAXIMO").InnerText)
        Assert.Equal("6.10", xml.DocumentElement("VERSION").InnerText)

        ' An earlier shared date does not take the user's back.
        File.WriteAllText(comun, "<A><ULTIMACOMPROBACION>20240101</ULTIMACOMPROBACION></A>")
        valores = {comun, "", "", "", "", "", "", "", ""}
        GetType(ntnActualizador).GetMethod("obtenerDatosXMLConf", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(agente, valores)
        valores(0) = propio
        GetType(ntnActualizador).GetMethod("sustituirDatosXMLConf", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(agente, valores)
        xml.Load(propio)
        Assert.Equal("20240310", xml.DocumentElement("ULTIMACOMPROBACION").InnerText)
    End Sub
End Class
