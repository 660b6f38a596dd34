Imports Lorvivex.LicenseManagementSystem.ZaldaRen
Imports Lorvivex.LicenseManagementSystem.ZaldaRen.Interfaces
Imports Lorvivex.LicenseManagementSystem.Misc.Main

' The agent keeps its folders in a process-wide singleton (AgentConfig), read from ALLUSERSPROFILE
' and APPDATA on first use: the tests point them at a temporary folder first and run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class LicenseAgentTests
    Private Shared ReadOnly Carpeta As String = PrepararCarpetas()

    Private Shared Function PrepararCarpetas() As String
        Dim raiz = Path.Combine(Path.GetTempPath(), "LicenseAgent.Tests-" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("ALLUSERSPROFILE", Path.Combine(raiz, "allusers"))
        Environment.SetEnvironmentVariable("APPDATA", Path.Combine(raiz, "appdata"))
        Directory.CreateDirectory(Environment.GetEnvironmentVariable("ALLUSERSPROFILE") & "\Lorvivex\Licenses")
        Directory.CreateDirectory(Environment.GetEnvironmentVariable("APPDATA") & "\Lorvivex\Licenses")
        Return raiz
    End Function

    Private Shared Function Invocar(funcion As String, ParamArray parametros As String()) As IResponse
        Assert.NotNull(Carpeta)
        Return New Main.Agent().InvokeFunction(funcion, parametros)
    End Function

    Private Shared Function Datos(respuesta As IResponse) As Dictionary(Of String, String)
        Return Enumerable.Range(0, respuesta.DataValuesCount).Select(Function(i) respuesta.GetDataValue(i)).ToDictionary(Function(d) d(0), Function(d) d(1))
    End Function

    <Fact>
    Public Sub GiveMeMyIdComputerIsStableAndChangesWithTheMachineData()
        Dim primera = Invocar("GiveMeMyIdComputer")
        Dim segunda = Invocar("GiveMeMyIdComputer")

        Assert.True(primera.Response)
        Assert.Equal(EnumResponseCode.Granted, primera.Code)
        Assert.False(String.IsNullOrEmpty(primera.Message))
        Assert.Equal(primera.Message, segunda.Message)

        ' The IdH history recomputes the id from a stored installation date: the machine's own
        ' date gives this id back, another date another id.
        Dim extractor As New SysInfoExtractor()
        Dim propia = extractor.CreationParametersForIdUniqueComputer()("InstallationDate")
        Assert.Equal(primera.Message, extractor.IdUniqueComputer(propia))
        Assert.NotEqual(primera.Message, extractor.IdUniqueComputer("19990101000000"))
    End Sub

    <Fact>
    Public Sub GetServerInformationReportsThisMachinesFlags()
        Dim anterior = Environment.GetEnvironmentVariable("SESSIONNAME")
        Try
            Environment.SetEnvironmentVariable("SESSIONNAME", Nothing)
            Dim local = Invocar("GetServerInformation")
            Dim flags = Datos(local)
            Assert.Equal(EnumResponseCode.NothingValue, local.Code)
            Assert.Equal({"AttentionRequired", "RunningInAServerOS", "RunningInRDP", "RunningInIIS", "RunningInTerminalServer", "RunningInCitrix", "RunningInApache", "OtherData"}, flags.Keys.ToArray())
            Assert.Equal("False", flags("RunningInRDP"))
            Assert.Equal(flags("AttentionRequired") = "False", local.Response)

            ' A remote desktop session needs attention: the answer is no.
            Environment.SetEnvironmentVariable("SESSIONNAME", "RDP-Tcp#0")
            Dim remota = Invocar("GetServerInformation")
            Assert.Equal("True", Datos(remota)("RunningInRDP"))
            Assert.Equal("True", Datos(remota)("AttentionRequired"))
            Assert.False(remota.Response)
        Finally
            Environment.SetEnvironmentVariable("SESSIONNAME", anterior)
        End Try
    End Sub

    <Fact>
    Public Sub TheLicenceServerRefusesAndNoLicenceIsGranted()
        ' No licence file: the download is refused, then the login.
        Dim sinUI = Invocar("CanIRunWithoutUI", "DigiIdentidad", "96", "6", "2", "usuario", "clave")
        Assert.False(sinUI.Response)
        Assert.Equal(EnumResponseCode.LoginFailed, sinUI.Code)

        Dim derecho = Invocar("HaveIRight", "DigiIdentidad", "6")
        Assert.False(derecho.Response)
        Assert.Equal(EnumResponseCode.LicenseFileNotFound, derecho.Code)

        Dim actualizar = Invocar("CanIUpdate", "DigiIdentidad", "6", "2")
        Assert.False(actualizar.Response)
        Assert.Equal(EnumResponseCode.ProblemSerializingLicenseFile, actualizar.Code)
    End Sub

    <Fact>
    Public Sub AnUnknownFunctionIsAnsweredAsNotImplemented()
        Dim respuesta = Invocar("GiveMeALicence", "DigiIdentidad")
        Assert.False(respuesta.Response)
        Assert.Equal(EnumResponseCode.NotImplementedRequest, respuesta.Code)
        Assert.Equal("Operation GiveMeALicence Not Implemented", respuesta.Reason)
    End Sub

    <Fact>
    Public Sub ALicenceFileMadeWithAnotherKeyIsRejected()
        ' A file encrypted under some other key: random bytes, as the agent's key cannot open them.
        Dim archivo = Main.AgentConfig.Instance.LicenseFileDestinationPathList(0)
        Dim bytes(95) As Byte
        Call New Random(7).NextBytes(bytes)
        File.WriteAllBytes(archivo, bytes)
        Try
            Dim respuesta = Invocar("CanIRun", "96", "6", "2")
            Assert.False(respuesta.Response)
            Assert.Equal(EnumResponseCode.ProblemSerializingLicenseFile, respuesta.Code)
        Finally
            File.Delete(archivo)
        End Try
    End Sub
End Class
