' Holds the environment checks gathered by InformationController as six settable flags plus
' free-form OtherData. AttentionRequired combines them into one read-only verdict.
Imports Lorvivex.LicenseManagementSystem.ZaldaRen.Interfaces

Namespace Main
    Public Class ServerInformationResponse
        Implements IServerInformationResponse
        Public ReadOnly Property AttentionRequired As Boolean Implements IServerInformationResponse.AttentionRequired
            Get
                ' True if any flag is set or OtherData has text. For example, all flags False with
                ' OtherData Nothing or an empty string gives False, while OtherData of a single
                ' space gives True, because IsNullOrEmpty does not treat whitespace as empty.
                Return (Me.RunningInApache) OrElse Me.RunningInApache OrElse Me.RunningInAServerOS OrElse Me.RunningInCitrix OrElse Me.RunningInIIS OrElse Me.RunningInRDP OrElse Me.RunningInTerminalServer OrElse Not String.IsNullOrEmpty(Me.OtherData)
            End Get
        End Property

        Public Property RunningInApache As Boolean Implements IServerInformationResponse.RunningInApache

        Public Property RunningInAServerOS As Boolean Implements IServerInformationResponse.RunningInAServerOS

        Public Property RunningInCitrix As Boolean Implements IServerInformationResponse.RunningInCitrix

        Public Property RunningInIIS As Boolean Implements IServerInformationResponse.RunningInIIS

        Public Property RunningInRDP As Boolean Implements IServerInformationResponse.RunningInRDP

        Public Property RunningInTerminalServer As Boolean Implements IServerInformationResponse.RunningInTerminalServer

        Public Property OtherData As String Implements IServerInformationResponse.OtherData
    End Class
End Namespace
