Namespace Global.Lorvivex.LicenseManagementSystem.Misc.Main
    ''' <summary>
    ''' Mira en qué entorno corre el equipo: sistema de servidor, sesión de escritorio remoto,
    ''' servidor web IIS o Apache en marcha, Citrix o servidor de terminales. Cada llamada lo mira de nuevo.
    ''' </summary>
    Public Class ServerInformation

        ''' <summary>Windows de servidor: ProductOptions\ProductType distinto de "WinNT" (ServerNT, LanmanNT).</summary>
        Public Function RunningInAServerOS() As Boolean
            Dim productType As String = SysInfoExtractor.ReadLocalMachineValue("SYSTEM\CurrentControlSet\Control\ProductOptions", "ProductType")
            Return Not String.IsNullOrEmpty(productType) AndAlso Not productType.Equals("WinNT", StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>Sesión de escritorio remoto: SESSIONNAME empieza por "RDP-".</summary>
        Public Function RunningInRDP() As Boolean
            Return SessionNameStartsWith("RDP-")
        End Function

        ''' <summary>Sesión Citrix: SESSIONNAME empieza por "ICA-".</summary>
        Public Function RunningInCitrix() As Boolean
            Return SessionNameStartsWith("ICA-")
        End Function

        ''' <summary>Servidor de terminales en modo aplicación: Terminal Server\TSAppCompat = 1.</summary>
        Public Function RunningInTerminalServer() As Boolean
            Return SysInfoExtractor.ReadLocalMachineValue("SYSTEM\CurrentControlSet\Control\Terminal Server", "TSAppCompat") = "1"
        End Function

        ''' <summary>IIS en marcha: procesos w3wp o inetinfo.</summary>
        Public Function RunningInIIS() As Boolean
            Return AnyProcess("w3wp", "inetinfo")
        End Function

        ''' <summary>Apache en marcha: procesos httpd o apache2.</summary>
        Public Function RunningInApache() As Boolean
            Return AnyProcess("httpd", "apache2", "apache")
        End Function

        Private Shared Function SessionNameStartsWith(ByVal prefix As String) As Boolean
            Dim session As String = Environment.GetEnvironmentVariable("SESSIONNAME")
            Return session IsNot Nothing AndAlso session.StartsWith(prefix, StringComparison.OrdinalIgnoreCase)
        End Function

        Private Shared Function AnyProcess(ParamArray names As String()) As Boolean
            For Each name In names
                Dim found = Process.GetProcessesByName(name)
                For Each p In found
                    p.Dispose()
                Next
                If found.Length > 0 Then
                    Return True
                End If
            Next
            Return False
        End Function
    End Class
End Namespace
