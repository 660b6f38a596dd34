' Declares mean, standard-deviation and outlier-discarding mean helpers over numeric arrays.
Namespace Utilities
    Public Interface IUtlEstadist
        Function Media(ByVal valores As Single()) As Single
        Function MediaConDescartes(ByVal valores As Single(), ByVal intervaloStdDev As Int32) As Single
        Function MediaConDescartes(ByVal valores As Int32(), ByVal intervaloStdDev As Int32) As Single
        Function StdDev(ByVal valores As Single()) As Single
        ''' <summary>
        ''' Accepts a precomputed mean, such as the result of Media, alongside the values.
        ''' </summary>
        Function StdDev(ByVal valores As Single(), ByVal media As Single) As Single
    End Interface
End Namespace
