''' <summary>
''' Da los indicadores del entorno (servidor, escritorio remoto, IIS, Citrix...) para GetServerInformation.
''' </summary>
Public Interface IInformationController
    Function ServerInformation() As Interfaces.IServerInformationResponse
End Interface
