Namespace Global.Lorvivex.DigiIdentidad.LOPD

    ''' <summary>
    ''' Adds one placeholder of a consent or check-in template (for example ###CIF###) with the text
    ''' that replaces it. A later value for the same placeholder replaces the earlier one.
    ''' </summary>
    Public NotInheritable Class ParseCustomValue

        Private Sub New()
        End Sub

        Public Shared Sub ParseToValueDictionary(ByVal marcador As String, ByVal valor As String, ByVal valores As Dictionary(Of String, String))
            valores(marcador) = If(valor, String.Empty)
        End Sub

    End Class

End Namespace
