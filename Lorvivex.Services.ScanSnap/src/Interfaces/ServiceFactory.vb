Namespace Global.Lorvivex.Services.ScanSnap.Interfaces

    ''' <summary>
    ''' Hands out the scanning services behind their interfaces.
    ''' </summary>
    Public Class ServiceFactory

        Public Function CreateStartScanningService() As IStartScanningService
            Return New StartScanningService
        End Function

        Public Function CreateRegistryAplicationService() As IregistryAplicationService
            Return New RegistryAplicationWindowsRegedit
        End Function

        Public Function CreateInfoScanSnapService() As IInfoScanSnapService
            Return New InfoScanSnapService
        End Function

    End Class

End Namespace
