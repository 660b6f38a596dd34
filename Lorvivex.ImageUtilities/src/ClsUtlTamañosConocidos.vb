' Scores a rectangle measured in millimetres against a list of known sizes, and converts between
' pixels and millimetres at a fixed DPI. TestMm scores every candidate and sorts the results.
' BestMatchMm takes the top score, and IdentificarEnMm needs exactly one candidate at or above the
' configured threshold. Candidates come from the list passed to the constructor when one is given,
' otherwise from the configuration.
Imports Lorvivex.ImageUtilities.Configuracion
Imports Lorvivex.ImageUtilities.Interfaces.Utilities

Public Class ClsUtlTamañosConocidos
    Implements IUtlTamañosConocidos

    Private _conf As Config = Nothing
    Private _tamaños As List(Of TamañoConocido) = Nothing
    Public Property dpi As Integer = 0 Implements IUtlTamañosConocidos.dpi

    Sub New(dotsPerInch As Integer, conf As Config)
        dpi = dotsPerInch
        _conf = conf
    End Sub

    ''' <summary>
    ''' Compara solo con los tamaños de la lista; el umbral es el de IdentificarEnMm.
    ''' </summary>
    Sub New(dotsPerInch As Integer, listaTamaños As List(Of TamañoConocido), valorUmbralTamañoConocido As Single)
        Me.New(dotsPerInch, New Config With {.UmbralIdentificarTamañoConocido = valorUmbralTamañoConocido})
        _tamaños = listaTamaños
    End Sub

    ''' <summary>
    ''' Si se puede identificar el tamaño pasado, devuelve el tamaño conocido identificado. En otro caso devuelve nothing
    ''' </summary>
    ''' <param name="lado1enMm"></param>
    ''' <param name="lado2enMm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IdentificarEnMm(lado1enMm As Integer, lado2enMm As Integer) As TamañoConocido Implements IUtlTamañosConocidos.IdentificarEnMm
        ' Exactly one candidate must reach the threshold. If none reach it, or if several do, the
        ' result is Nothing, so a measurement close to two known sizes counts as unidentified.
        Dim resultados As IEnumerable(Of TamañoConocidoMatch) = Me.TestMm(lado1enMm, lado2enMm).Where(Function(p) p.Similitud >= _conf.UmbralIdentificarTamañoConocido)
        If resultados.Count = 1 Then
            Return resultados(0).tamaño
        Else
            Return Nothing
        End If
    End Function

    Public Function BestMatchMm(lado1enMm As Integer, lado2enMm As Integer) As TamañoConocidoMatch Implements IUtlTamañosConocidos.BestMatchMm
        Dim tests = Me.TestMm(lado1enMm, lado2enMm)
        ' TestMm already returns its list sorted, so this takes the first element. With no
        ' candidates, FirstOrDefault gives the type's default value.
        Return (From tamMatch In tests Order By tamMatch.Similitud Descending).FirstOrDefault
    End Function

    Public Function TestMm(lado1enMm As Integer, lado2enMm As Integer) As List(Of TamañoConocidoMatch) Implements IUtlTamañosConocidos.TestMm
        Dim listMatches As New List(Of TamañoConocidoMatch)

        ' Splitting the sides into long and short means the orientation of the measurement does
        ' not change the score.
        Dim ladoLargoPasado As Integer = If(lado1enMm >= lado2enMm, lado1enMm, lado2enMm)
        Dim ladoCortoPasado As Integer = If(lado1enMm >= lado2enMm, lado2enMm, lado1enMm)
        Dim arealPasado As Integer = ladoLargoPasado * ladoCortoPasado
        Dim factorPenalizacion As Single = _conf.HallarPuntosInteres.FactorPenalizacionExcesoTamaño

        For Each tamaño As TamañoConocido In If(_tamaños, _conf.TamañosConocidos)
            Dim factorLargo As Double = 0
            Dim factorCorto As Double = 0
            Dim factorArea As Double = 0

            ' Each factor is the smaller value divided by the larger, which is 1 for a perfect
            ' fit. An oversize measurement also loses a penalty in proportion to its relative
            ' excess. Example with penalty 1, known size 297x210 and measured size 300x200: long
            ' factor 297/300 - 3/297 ≈ 0.980, short factor 200/210 ≈ 0.952, area factor
            ' 60000/62370 ≈ 0.962, giving a similarity of about 0.965.
            If ladoLargoPasado <= tamaño.LadoLargoMm Then
                factorLargo = ladoLargoPasado / tamaño.LadoLargoMm
            Else
                factorLargo = tamaño.LadoLargoMm / ladoLargoPasado - (factorPenalizacion * (ladoLargoPasado - tamaño.LadoLargoMm) / tamaño.LadoLargoMm)
            End If

            If ladoCortoPasado <= tamaño.LadoCortoMm Then
                factorCorto = ladoCortoPasado / tamaño.LadoCortoMm
            Else
                factorCorto = tamaño.LadoCortoMm / ladoCortoPasado - (factorPenalizacion * (ladoCortoPasado - tamaño.LadoCortoMm) / tamaño.LadoCortoMm)
            End If

            Dim area As Integer = tamaño.LadoLargoMm * tamaño.LadoCortoMm
            If arealPasado <= area Then
                factorArea = arealPasado / area
            Else
                factorArea = area / arealPasado - (factorPenalizacion * (arealPasado - area) / area)
            End If

            ' Takes the mean of the three factors and clamps it at 0, because the penalties can
            ' push it below zero.
            Dim similitud As Single = Math.Max(0, (factorCorto + factorLargo + factorArea) / 3)

            listMatches.Add(New TamañoConocidoMatch With {.tamaño = tamaño, .Similitud = similitud})
        Next

        Return (From tamMatch In listMatches Order By tamMatch.Similitud Descending).ToList
    End Function

    Public Function DpiToMm(numeroPixels As Integer) As Single Implements IUtlTamañosConocidos.DpiToMm
        ' Uses 25.4 mm per inch. For example, 600 pixels at 300 dpi give 50.8 mm.
        Return CSng(numeroPixels * 25.4 / dpi)
    End Function

    Public Function MmToDpi(numeroMm As Integer) As Single Implements IUtlTamañosConocidos.MmToDpi
        ' Does the inverse of DpiToMm and returns a pixel count. For example, 50 mm at 300 dpi
        ' give about 590.6.
        Return CSng(dpi * numeroMm / 25.4)
    End Function

End Class
