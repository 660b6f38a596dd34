Namespace Global.Lorvivex.LicenseManagementSystem.Misc
    ''' <summary>
    ''' Credenciales del cliente guardadas en Client.bin (AgentConfig.SaveClientData).
    ''' </summary>
    <Serializable>
    Public Class DataClient
        Public Property UserName As String
        Public Property Password As String
        Public Property CreationDate As DateTime
    End Class

    ''' <summary>
    ''' Una entrada del histórico IdH.bin: el Id único del equipo y los datos con que se calculó.
    ''' </summary>
    <Serializable>
    Public Class IdUniqueComputerGenerationInfo
        Public Property IdUniqueComputer As String
        Public Property CreationParameters As Dictionary(Of String, String)
        Public Property CreationDate As DateTime
    End Class
End Namespace
