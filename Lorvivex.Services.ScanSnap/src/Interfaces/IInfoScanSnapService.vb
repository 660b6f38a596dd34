Imports Lorvivex.Data.ScanSnap.Entities

Namespace Global.Lorvivex.Services.ScanSnap.Interfaces

    ''' <summary>
    ''' Lists the supported scanners connected to this computer.
    ''' </summary>
    Public Interface IInfoScanSnapService
        Function ListAvailablesScanSnapDevices() As List(Of EnumScanSnapDevices)
    End Interface

End Namespace
