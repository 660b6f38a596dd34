Imports Lorvivex.ImageUtilities.Interfaces.Operaciones

''' <summary>
''' Similitud entre dos imágenes: ambas se reducen a una rejilla de grises de TamañoRejilla x
''' TamañoRejilla y la similitud es 100 menos la diferencia media de luminosidad en porcentaje.
''' </summary>
Public Class ClsComparar
    Implements IComparar

    Private Const TamañoRejilla As Integer = 32

    Public Function CheckSimilarity(strPath1 As String, strPath2 As String) As Single Implements IComparar.CheckSimilarity
        Using bmp1 As New Bitmap(strPath1), bmp2 As New Bitmap(strPath2)
            Return CheckSimilarity(bmp1, bmp2)
        End Using
    End Function

    Public Function CheckSimilarity(bmp1 As Bitmap, bmp2 As Bitmap) As Single Implements IComparar.CheckSimilarity
        Dim grises1 = Rejilla(bmp1)
        Dim grises2 = Rejilla(bmp2)
        Dim diferencia As Double = 0
        For i As Integer = 0 To grises1.Length - 1
            diferencia += System.Math.Abs(grises1(i) - grises2(i))
        Next
        Return CSng(100 * (1 - diferencia / grises1.Length))
    End Function

    Private Function Rejilla(bmp As Bitmap) As Single()
        Dim grises(TamañoRejilla * TamañoRejilla - 1) As Single
        Using reducida As New Bitmap(TamañoRejilla, TamañoRejilla)
            Using g As Graphics = Graphics.FromImage(reducida)
                g.DrawImage(bmp, New Rectangle(0, 0, TamañoRejilla, TamañoRejilla))
            End Using
            For y As Integer = 0 To TamañoRejilla - 1
                For x As Integer = 0 To TamañoRejilla - 1
                    grises(y * TamañoRejilla + x) = reducida.GetPixel(x, y).GetBrightness()
                Next
            Next
        End Using
        Return grises
    End Function

End Class
