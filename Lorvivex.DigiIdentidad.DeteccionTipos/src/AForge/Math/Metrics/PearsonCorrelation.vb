Namespace AForge.Math.Metrics
    ''' <summary>
    ''' Pearson correlation of two vectors of the same length, from -1 to 1. A vector with no
    ''' variation correlates with nothing, so the score is 0.
    ''' </summary>
    Public Class PearsonCorrelation
        Implements ISimilarity

        Public Function GetSimilarityScore(p As Integer(), q As Integer()) As Double Implements ISimilarity.GetSimilarityScore
            If p.Length <> q.Length Then Throw New ArgumentException("Los vectores deben tener la misma longitud")
            Dim n As Integer = p.Length
            Dim mediaP As Double = p.Average()
            Dim mediaQ As Double = q.Average()
            Dim covarianza, varianzaP, varianzaQ As Double
            For i As Integer = 0 To n - 1
                Dim dp As Double = p(i) - mediaP
                Dim dq As Double = q(i) - mediaQ
                covarianza += dp * dq
                varianzaP += dp * dp
                varianzaQ += dq * dq
            Next
            If varianzaP = 0 OrElse varianzaQ = 0 Then Return 0
            Return covarianza / System.Math.Sqrt(varianzaP * varianzaQ)
        End Function
    End Class
End Namespace
