''' <summary>
''' Reorders an array of image numbers so that the first half and the second half alternate, taking
''' item i and then item i plus half. For example, six items [0,1,2,3,4,5] become [0,3,1,4,2,5].
''' Arrays of three or fewer items, and any input that throws, are returned unchanged.
''' </summary>
Friend Class ntnTwain_IntercaladorAnversosReversos

    Public Sub New()
    End Sub

    Public Function IntercalarArrayImagenes(ByVal ArrayImagenes() As Integer) As Integer()
        IntercalarArrayImagenes = ArrayImagenes

        Try
            Dim arr() As Integer

            Dim NumeroDeDocumentos As Integer = ArrayImagenes.Length

            If NumeroDeDocumentos > 3 Then
                Dim NumeroDeDocumentosAIntercalar As Integer = Int(NumeroDeDocumentos / 2)
                ReDim arr(ArrayImagenes.GetUpperBound(0))
                For i As Integer = 0 To NumeroDeDocumentosAIntercalar - 1
                    arr(i * 2) = ArrayImagenes(i)
                    arr(i * 2 + 1) = ArrayImagenes(i + NumeroDeDocumentosAIntercalar)
                Next
                If NumeroDeDocumentos Mod 2 = 1 Then arr(NumeroDeDocumentos - 1) = ArrayImagenes(NumeroDeDocumentos - 1)
                IntercalarArrayImagenes = arr
            End If

        Catch ex As Exception

        End Try
    End Function

End Class
