Option Compare Text

Module FuncionesCadenas

    ''' <summary>
    ''' Metodo que divide la cadena que contiene los nombres del Padre y de la Madre
    ''' </summary>
    Public Sub DividirNombrePadreyMadre(ByVal strNomPadres As String, ByRef NombresPadres() As String)
        Try
            ' An existing slash wins, and any joining words then stay in the names.
            If Not strNomPadres.Contains(" / ") AndAlso Not strNomPadres.Contains("/") Then
                ' Case-sensitive: only uppercase Y, E or V match, and every occurrence of the
                ' first one found becomes a slash, which can give more than two names.
                If strNomPadres.Contains(" Y ") Then
                    strNomPadres = strNomPadres.Replace(" Y ", "/")
                ElseIf strNomPadres.Contains(" E ") Then
                    strNomPadres = strNomPadres.Replace(" E ", "/")
                ElseIf strNomPadres.Contains(" V ") Then
                    strNomPadres = strNomPadres.Replace(" V ", "/")
                End If
            End If

            ' No separator gives one element. A null input is swallowed, leaving the array as
            ' passed.
            NombresPadres = strNomPadres.Split("/")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Metodo que comprueba si la cadena del primer parametro es completamente alfabetica (incluyendo las ñ)
    ''' </summary>
    ''' <param name="strcad">Cadena que se quiere comprobar si es completamente alfabetica</param>
    ''' <returns>True si todos los caracteres son alfabeticos y False si no lo son</returns>
    Public Function EsCadenaSoloLetras(ByVal strcad As String) As Boolean

        If (String.IsNullOrEmpty(strcad)) Then
            Return False
        End If


        ' Only spaces are removed, so a text of just spaces returns True.
        strcad = strcad.Replace(" ", "")

        For i As Integer = 0 To (strcad.Length - 1)
            If (Not Char.IsLetter(strcad, i) AndAlso Not strcad.Substring(i, 1) = vbCr AndAlso Not strcad.Substring(i, 1) = vbLf) Then
                Return False
            End If
        Next

        Return True

    End Function


End Module
