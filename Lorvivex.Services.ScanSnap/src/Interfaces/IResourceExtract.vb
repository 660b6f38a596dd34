Namespace Global.Lorvivex.Services.ScanSnap.Interfaces

    ''' <summary>
    ''' Writes an embedded program to disk and returns its path.
    ''' </summary>
    Public Interface IResourceExtract
        Function ExtractRegistration() As String
    End Interface

End Namespace
