''' <summary>
''' Where the ScanSnapInterface program is expected: a ScanSnapInterface folder beside the
''' application. The program does not ship with this library.
''' </summary>
Public Class ExtractScanSnapInterface

    Public Shared ReadOnly Property ScansnapInterfacePath As String
        Get
            Return IO.Path.Combine(Application.StartupPath, "ScanSnapInterface", "ScanSnapInterface.exe")
        End Get
    End Property

End Class
