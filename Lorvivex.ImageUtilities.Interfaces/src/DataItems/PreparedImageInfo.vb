Namespace DataItems
    ''' <summary>
    ''' The prepared (rescaled and filtered) bitmap and the factor it was scaled by from the
    ''' original. Disposing it disposes the bitmap.
    ''' </summary>
    Public Class PreparedImageInfo
        Implements IDisposable

        Public Property Bitmap As Bitmap
        Public Property FactorEscala As Single

        Public Sub Dispose() Implements IDisposable.Dispose
            If Bitmap IsNot Nothing Then
                Bitmap.Dispose()
                Bitmap = Nothing
            End If
        End Sub
    End Class
End Namespace
