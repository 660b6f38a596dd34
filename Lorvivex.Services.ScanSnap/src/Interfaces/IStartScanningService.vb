Imports Lorvivex.Data.ScanSnap.Entities

Namespace Global.Lorvivex.Services.ScanSnap.Interfaces

    ''' <summary>
    ''' Scans with the profile given and returns the result file's list of images.
    ''' </summary>
    Public Interface IStartScanningService
        Event OnFinishedScanAsync(obj As ResulScan)
        Function Scan(ByVal appName As String, ByVal sRequest As ScanProfile) As ResulScan
        Function ScanAsync(appName As String, sRequest As ScanProfile) As ResulScan
    End Interface

End Namespace
