Namespace Interfaces
    ''' <summary>
    ''' Indicadores del entorno en el que corre el agente (Main.ServerInformationResponse).
    ''' </summary>
    Public Interface IServerInformationResponse
        ReadOnly Property AttentionRequired As Boolean
        Property RunningInApache As Boolean
        Property RunningInAServerOS As Boolean
        Property RunningInCitrix As Boolean
        Property RunningInIIS As Boolean
        Property RunningInRDP As Boolean
        Property RunningInTerminalServer As Boolean
        Property OtherData As String
    End Interface
End Namespace
