Imports Lorvivex.LicenseManagementSystem.ZaldaRen.Main
Imports Lorvivex.LicenseManagementSystem.LogSystem
Imports Lorvivex.LicenseManagementSystem.ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Contracts

''' <summary>
''' Traza del agente. Sólo escribe si existe el archivo LogMe.log en una carpeta de licencias:
''' su primera línea es la ruta del archivo de traza (AgentConfig.LogFilePath).
''' </summary>
Public Module LogModule

    Public Sub LogToFile(ByVal msg As String)
        If Not AgentConfig.Instance.IsLogActive Then
            Return
        End If
        Try
            Dim logger As New SimpleFileLogger(AgentConfig.Instance.LogFilePath)
            logger.LogToFile(msg)
        Catch ex As Exception
            'La traza nunca detiene al agente
        End Try
    End Sub

    ''' <summary>
    ''' Traza una petición de licencia, sin las contraseñas.
    ''' </summary>
    Public Sub logRequest(ByVal req As RequestFromAgentInformation)
        LogToFile(String.Format("Petición: Agente={0} Versión={1} Modo={2} IdUnico={3} Equipo={4} UsuarioEquipo={5} Cliente={6} ConClave={7} EsCliente={8} Demo={9}",
                                req.IdAgent, req.IdVersion, req.IdMode, req.IdUniqueComputer, req.ComputerName, req.ComputerUserName,
                                req.ClientUsername, req.IHaveAnAuthKey, req.ImAClient, req.AllowDemo))
    End Sub

End Module
