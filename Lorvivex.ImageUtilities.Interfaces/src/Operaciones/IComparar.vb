Imports System.Drawing

Namespace Operaciones

    ''' <summary>
    ''' Define el servicio de cálculo de la similitud entre dos imágenes.
    ''' </summary>
    Public Interface IComparar
        ''' <summary>
        ''' Devuelve el conjunto la similitud entre dos imágenes.
        ''' </summary>
        ''' <param name="strPath1">Path de la imagen 1</param>
        ''' <param name="strPath2">Path de la imagen 2</param>
        ''' <returns>Coeficiente de similitud entre la imagen 0% y 100%</returns>
        Function CheckSimilarity(ByVal strPath1 As String, ByVal strPath2 As String) As Single
        ''' <summary>
        ''' Devuelve el conjunto la similitud entre dos imágenes.
        ''' </summary>
        ''' <param name="bmp1">Primera imagen.</param>
        ''' <param name="bmp2">Segunda imagen.</param>
        ''' <returns>Coeficiente de similitud entre la imagen 0% y 100%</returns>
        Function CheckSimilarity(ByVal bmp1 As Bitmap, ByVal bmp2 As Bitmap) As Single
    End Interface
End Namespace
