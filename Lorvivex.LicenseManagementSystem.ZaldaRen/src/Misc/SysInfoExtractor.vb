Imports Microsoft.Win32

Namespace Global.Lorvivex.LicenseManagementSystem.Misc
    Public Interface ISysInfoExtractor
        ''' <summary>Id único del equipo; con InstallationDate, el que saldría con esa fecha de instalación.</summary>
        Function IdUniqueComputer(Optional ByVal InstallationDate As String = Nothing) As String
        ''' <summary>Datos del equipo con los que se calcula el Id único.</summary>
        Function CreationParametersForIdUniqueComputer() As Dictionary(Of String, String)
    End Interface
End Namespace

Namespace Global.Lorvivex.LicenseManagementSystem.Misc.Main
    ''' <summary>
    ''' Lee los datos de este equipo: nombre, identificador de la máquina y fecha de instalación
    ''' del sistema. En Windows vienen del registro (Cryptography\MachineGuid y
    ''' Windows NT\CurrentVersion\InstallDate); en otros sistemas de /etc/machine-id (su contenido
    ''' y su fecha de escritura). El Id único es el MD5 de esos datos.
    ''' </summary>
    Public Class SysInfoExtractor
        Implements ISysInfoExtractor

        Public Function NetBIOSName() As String
            Return Environment.MachineName
        End Function

        Public Function IdUniqueComputer(Optional ByVal InstallationDate As String = Nothing) As String Implements ISysInfoExtractor.IdUniqueComputer
            Dim parameters = CreationParametersForIdUniqueComputer()
            If InstallationDate IsNot Nothing Then
                parameters("InstallationDate") = InstallationDate
            End If
            Return CalculateId(parameters)
        End Function

        Public Function CreationParametersForIdUniqueComputer() As Dictionary(Of String, String) Implements ISysInfoExtractor.CreationParametersForIdUniqueComputer
            Dim parameters As New Dictionary(Of String, String)
            parameters("ComputerName") = Environment.MachineName
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                parameters("MachineId") = ReadLocalMachineValue("SOFTWARE\Microsoft\Cryptography", "MachineGuid")
                parameters("InstallationDate") = ReadLocalMachineValue("SOFTWARE\Microsoft\Windows NT\CurrentVersion", "InstallDate")
            Else
                Dim machineIdFile As String = New String() {"/etc/machine-id", "/var/lib/dbus/machine-id"}.FirstOrDefault(Function(f) File.Exists(f))
                If machineIdFile Is Nothing Then
                    parameters("MachineId") = String.Empty
                    parameters("InstallationDate") = String.Empty
                Else
                    parameters("MachineId") = File.ReadAllText(machineIdFile).Trim()
                    parameters("InstallationDate") = File.GetLastWriteTimeUtc(machineIdFile).ToString("yyyyMMddHHmmss")
                End If
            End If
            Return parameters
        End Function

        ''' <summary>
        ''' MD5 en mayúsculas de "clave=valor" de cada dato, en orden de clave.
        ''' </summary>
        Friend Shared Function CalculateId(ByVal parameters As Dictionary(Of String, String)) As String
            Dim text As String = String.Join("|", parameters.OrderBy(Function(p) p.Key, StringComparer.Ordinal).Select(Function(p) p.Key & "=" & p.Value))
            Return New HashCalculator().getMD5Hash(text).ToUpperInvariant()
        End Function

        Friend Shared Function ReadLocalMachineValue(ByVal keyPath As String, ByVal name As String) As String
            Using key As RegistryKey = Registry.LocalMachine.OpenSubKey(keyPath)
                If key Is Nothing Then
                    Return String.Empty
                End If
                Return Convert.ToString(key.GetValue(name, String.Empty))
            End Using
        End Function
    End Class
End Namespace
