' Builds a server-information response by asking a ServerInformation object for each
' hosting-environment check and copying the six boolean results into a new
' ServerInformationResponse.
Imports Lorvivex.LicenseManagementSystem.Misc.Main

Namespace Controllers

    Public Class InformationController
        Implements IInformationController
        Public Function ServerInformation() As Interfaces.IServerInformationResponse Implements IInformationController.ServerInformation
            ' OtherData is never set here, so the response's AttentionRequired depends only on the
            ' six flags copied below.
            Dim response As New Main.ServerInformationResponse
            Dim ServInfo As New ServerInformation
            response.RunningInApache = ServInfo.RunningInApache()
            response.RunningInAServerOS = ServInfo.RunningInAServerOS()
            response.RunningInCitrix = ServInfo.RunningInCitrix()
            response.RunningInIIS = ServInfo.RunningInIIS()
            response.RunningInRDP = ServInfo.RunningInRDP()
            response.RunningInTerminalServer = ServInfo.RunningInTerminalServer()
            Return response
        End Function
    End Class

End Namespace
