Namespace Interfaces
    ''' <summary>
    ''' Creates the reader over the given pattern file. The file is read at the first reading,
    ''' so a licence check needs no pattern file.
    ''' </summary>
    Public Class CMC7Factory
        Public Function GetCMC7Reader(PatternFilePath As String) As ICMC7Reader
            Return New LectorCMC7 With {.PatternFilePath = PatternFilePath}
        End Function
    End Class
End Namespace
