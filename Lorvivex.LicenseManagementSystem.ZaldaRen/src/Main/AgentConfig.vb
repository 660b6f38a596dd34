Imports Lorvivex.LicenseManagementSystem.Misc.Main
Imports Lorvivex.LicenseManagementSystem.ZaldaRen.Interfaces
Imports Lorvivex.LicenseManagementSystem.Misc
Imports Microsoft.Practices.Unity

Namespace Main
<Global.System.Runtime.InteropServices.ComVisibleAttribute(False)> _
Public NotInheritable Class AgentConfig
    Public Shared ReadOnly Instance As New AgentConfig

    'IdAgente IMPORTANTE - Se cargará desde algún sitio
    Public Property IDAgent As String
    'IdUnico que identi es computador
    Public Property IdUniqueComputer As String
    'Datos que se usaron para generar el Unique desde GetMyData
    Public Property ParametersCreationIdUniqueComputer As Dictionary(Of String, String)

    'Usuario Windows actual
    Public Property ComputerCurrentUserName As String
    'Nombre del equipo
    Public Property ComputerName As String

    Private ReadOnly _RelativeServicesConfigurationFolder As String = "\ServicesConfig"
    Private ReadOnly _LicenseFileName As String = "obmezaLicenseFile.bin"
    Private ReadOnly _DistributorFileName As String = "Distributor.bin"
    Private ReadOnly _ClientFileName As String = "Client.bin"
    Private ReadOnly _IDUniqueHistoryFileName As String = "IdH.bin"

    Private ReadOnly _Serializer As New Serializer
    Private ReadOnly _Encripter As New Encripter

    ''' <summary>
    ''' Each path list holds candidate locations in a fixed priority order: ALLUSERSPROFILE, then
    ''' CommonApplicationData, then APPDATA. Readers stop at the first usable file, while writers
    ''' try every entry.
    ''' </summary>
    Public Property ServicesConfigurationPathList As New List(Of String)
    Public Property LicenseFileDestinationPathList As New List(Of String)
    Public Property DistributorFilePathList As New List(Of String)
    Public Property ClientFilePathList As New List(Of String)
    ''' <summary>
    ''' This list gets only two entries, CommonApplicationData and APPDATA, so history is never read
    ''' from or written to the ALLUSERSPROFILE location.
    ''' </summary>
    Public Property IDUniqueHistoryPathList As New List(Of String)

    Public Property InternetApplicationPath As String = "https://licencias.example"

    'lista de posibles rutas para activar el log
    Private ReadOnly _LogToFilePathList As New List(Of String)
    'nombre del fichero que acvita el log
    Private ReadOnly _ActivaleLogFileName As String = "LogMe.log"

    ''' <summary>
    ''' Fixed at construction from LogFilePath. Creating or removing the marker file later has no
    ''' effect until the process starts again.
    ''' </summary>
    Public Property IsLogActive As Boolean
    Public Property LogFilePath As String

    Private Sub New()
        ' When an environment variable is not defined, GetEnvironmentVariable returns Nothing and
        ' String.Concat treats it as empty, so the candidate path starts at "\Lorvivex" instead of
        ' throwing.
        ServicesConfigurationPathList.Add(String.Concat(Environment.GetEnvironmentVariable("ALLUSERSPROFILE"), "\Lorvivex\Licenses\", _RelativeServicesConfigurationFolder))
        ServicesConfigurationPathList.Add(String.Concat(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "\Lorvivex\Licenses\", _RelativeServicesConfigurationFolder))
        ServicesConfigurationPathList.Add(String.Concat(Environment.GetEnvironmentVariable("APPDATA"), "\Lorvivex\Licenses\", _RelativeServicesConfigurationFolder))

        LicenseFileDestinationPathList.Add(String.Concat(Environment.GetEnvironmentVariable("ALLUSERSPROFILE"), "\Lorvivex\Licenses\", _LicenseFileName))
        LicenseFileDestinationPathList.Add(String.Concat(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "\Lorvivex\Licenses\", _LicenseFileName))
        LicenseFileDestinationPathList.Add(String.Concat(Environment.GetEnvironmentVariable("APPDATA"), "\Lorvivex\Licenses\", _LicenseFileName))

        DistributorFilePathList.Add(String.Concat(Environment.GetEnvironmentVariable("ALLUSERSPROFILE"), "\Lorvivex\Licenses\", _DistributorFileName))
        DistributorFilePathList.Add(String.Concat(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "\Lorvivex\Licenses\", _DistributorFileName))
        DistributorFilePathList.Add(String.Concat(Environment.GetEnvironmentVariable("APPDATA"), "\Lorvivex\Licenses\", _DistributorFileName))

        ClientFilePathList.Add(String.Concat(Environment.GetEnvironmentVariable("ALLUSERSPROFILE"), "\Lorvivex\Licenses\", _ClientFileName))
        ClientFilePathList.Add(String.Concat(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "\Lorvivex\Licenses\", _ClientFileName))
        ClientFilePathList.Add(String.Concat(Environment.GetEnvironmentVariable("APPDATA"), "\Lorvivex\Licenses\", _ClientFileName))

        IDUniqueHistoryPathList.Add(String.Concat(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "\Lorvivex\Licenses\", _IDUniqueHistoryFileName))
        IDUniqueHistoryPathList.Add(String.Concat(Environment.GetEnvironmentVariable("APPDATA"), "\Lorvivex\Licenses\", _IDUniqueHistoryFileName))

        _LogToFilePathList.Add(String.Concat(Environment.GetEnvironmentVariable("ALLUSERSPROFILE"), "\Lorvivex\Licenses\", _ActivaleLogFileName))
        _LogToFilePathList.Add(String.Concat(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "\Lorvivex\Licenses\", _ActivaleLogFileName))
        _LogToFilePathList.Add(String.Concat(Environment.GetEnvironmentVariable("APPDATA"), "\Lorvivex\Licenses\", _ActivaleLogFileName))

        ' Logging is active only when a marker file exists and its first line is not empty. An
        ' empty marker gives Nothing here, so IsLogActive is False.
        LogFilePath = GetLogFilePath()
        IsLogActive = Not String.IsNullOrEmpty(LogFilePath)

        IDAgent = "12"
        ' The identifier and the parameters used to build it come from two separate Resolve calls
        ' on MiscIoC. Both are taken here once, and SaveIdUniqueHistory stores these cached
        ' values.
        IdUniqueComputer = CalcUniqueComputer()
        ParametersCreationIdUniqueComputer = GetParametersCreationForIdUnique()
        ComputerName = Environment.MachineName
        ComputerCurrentUserName = Environment.UserName
    End Sub

    Private Function CalcUniqueComputer() As String
        Return MiscIoC.Container.Resolve(Of ISysInfoExtractor).IdUniqueComputer
    End Function

    Private Function GetParametersCreationForIdUnique() As Dictionary(Of String, String)
        Return MiscIoC.Container.Resolve(Of ISysInfoExtractor).CreationParametersForIdUniqueComputer
    End Function

    ''' <summary>
    ''' Returns the first client record that can be read, in list order. Missing or unreadable files
    ''' are skipped without notice, and Nothing is returned when no location yields a record.
    ''' </summary>
    Public Function GetClientData() As DataClient
        For Each ClientFilePath In ClientFilePathList
            Dim lTmp As DataClient = TryGetClientDataFromPath(ClientFilePath)
            If Not IsNothing(lTmp) Then
                Return lTmp
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Same first-match search as GetClientData, but over the history locations. The first file
    ''' that decrypts and deserializes wins, even if a later file holds more entries.
    ''' </summary>
    Public Function GetIdUniqueHistoriy() As List(Of IdUniqueComputerGenerationInfo)
        For Each IDUniqueHistoryPath In IDUniqueHistoryPathList
            Dim lTmp As List(Of IdUniqueComputerGenerationInfo) = TryGetIdUniqueHistoryFromPath(IDUniqueHistoryPath)
            If Not IsNothing(lTmp) Then
                Return lTmp
            End If
        Next
        Return Nothing
    End Function

    Private Function TryGetClientDataFromPath(fullpath As String) As DataClient
        If Not IO.File.Exists(fullpath) Then
            Return Nothing
        End If
        ' Any deserialization failure is turned into Nothing, so a damaged file looks the same as
        ' a missing one and the search simply moves on.
        Try
            Return _Serializer.BinaryDeserialize(Of DataClient)(fullpath)
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Reverses the steps of SaveIdUniqueHistory: raw bytes, then DecryptBytesArray, then binary
    ''' deserialization. A failure at any step returns Nothing.
    ''' </summary>
    Private Function TryGetIdUniqueHistoryFromPath(fullpath As String) As List(Of IdUniqueComputerGenerationInfo)
        If Not IO.File.Exists(fullpath) Then
            Return Nothing
        End If
        Try
            Dim e() As Byte = IO.File.ReadAllBytes(fullpath)

            'Decodificamos
            Dim d() As Byte = _Encripter.DecryptBytesArray(e)

            Return _Serializer.BinaryDeserializeFromByteArray(Of List(Of IdUniqueComputerGenerationInfo))(d)
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Writes the same record to every client location, not just the first. CreationDate is taken
    ''' once, so all copies share one timestamp. A failure at one path is swallowed and the loop
    ''' continues, and a log line appears only if no path succeeded.
    ''' </summary>
    Public Sub SaveClientData(Name As String, Pass As String)
        Dim clientInfo As New DataClient With {.UserName = Name, .Password = Pass, .CreationDate = DateTime.Now}

        Dim hasBeenSaved As Boolean = False

        For Each file In ClientFilePathList
            Try
                ' The old file is deleted before serializing. If serialization then fails, that
                ' location is left without a file, and GetClientData falls through to the next
                ' path.
                If IO.File.Exists(file) Then
                    IO.File.Delete(file)
                End If

                _Serializer.BinarySerialize(file, clientInfo)

                LogModule.LogToFile("SaveClientData-> Datos del usuario guardados en disco en " & file)

                hasBeenSaved = True
            Catch ex As Exception
                'no hacemos nada
            End Try
        Next

        If Not hasBeenSaved Then
            LogModule.LogToFile("SaveClientData-> Datos del usuario NO pudieron ser guardados en disco ")
        End If
    End Sub

    ''' <summary>
    ''' Appends one entry (current identifier, its creation parameters and the current time) to each
    ''' history location, reading and rewriting every file on its own. The copies can therefore
    ''' differ: if the CommonApplicationData file holds three entries and the APPDATA file is
    ''' missing, afterwards they hold four and one.
    ''' </summary>
    Public Sub SaveIdUniqueHistory()
        Dim IdUnique As New IdUniqueComputerGenerationInfo With {
        .IdUniqueComputer = IdUniqueComputer,
        .CreationParameters = ParametersCreationIdUniqueComputer,
        .CreationDate = DateTime.Now}


        Dim hasBeenSaved As Boolean = False

        For Each file In IDUniqueHistoryPathList
            Try
                'Recuperamos si lo hay y lo actualizamos
                Dim ListOfPasts As List(Of IdUniqueComputerGenerationInfo) = TryGetIdUniqueHistoryFromPath(file)
                ' A missing file, or one that cannot be decrypted or deserialized, starts a fresh
                ' list. The rewrite then replaces an unreadable file and its earlier entries.
                If ListOfPasts Is Nothing Then
                    ListOfPasts = New List(Of IdUniqueComputerGenerationInfo)
                End If
                ListOfPasts.Add(IdUnique)

                If IO.File.Exists(file) Then
                    IO.File.Delete(file)
                End If

                ' Serialize first, then encrypt, so that TryGetIdUniqueHistoryFromPath can undo
                ' the steps in the opposite order.
                Dim d() As Byte = _Serializer.BinarySerializeToByteArray(ListOfPasts)

                'Ofuscamos
                Dim e() As Byte = _Encripter.EncryptBytesArray(d)
                IO.File.WriteAllBytes(file, e)

                LogModule.LogToFile("SaveIdUniqueHistory-> Datos de la generación del Id Único guardados en disco en " & file)

                hasBeenSaved = True
            Catch ex As Exception
                'no hacemos nada
            End Try
        Next

        If Not hasBeenSaved Then
            LogModule.LogToFile("SaveIdUniqueHistory-> Datos del histórico del ID Único NO pudieron ser guardados en disco ")
        End If
    End Sub

    ''' <summary>
    ''' Only the first existing marker file in list order is consulted, and its first line is taken
    ''' as the log file path. Later markers are ignored even when the first one is empty.
    ''' </summary>
    Private Function GetLogFilePath() As String
        For Each logPath In _LogToFilePathList
            If IO.File.Exists(logPath) Then
                Return IO.File.ReadAllLines(logPath).FirstOrDefault
            End If
        Next
        Return String.Empty
    End Function


End Class
End Namespace
