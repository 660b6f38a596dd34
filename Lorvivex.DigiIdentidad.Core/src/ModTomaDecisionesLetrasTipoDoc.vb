''' <summary>
''' Maps a raw document-type code to one of a fixed set of codes, with one function per document
''' family. Every function returns a fixed default for an empty input, which also covers Nothing
''' because Visual Basic compares Nothing as equal to an empty string. Only two-character inputs are
''' examined letter by letter. Any other length gets a fixed result, or, in the first function, one
''' letter. The functions share no state and can be called in any order.
''' </summary>
Module ModTomaDecisionesLetrasTipoDoc
    Public Function CorregirLetrasTipoDocumentoPasaporte(ByVal strcad As String) As String

        Dim strCamp As String
        Dim strTipoDoc As String

        strTipoDoc = strcad

        'Si no hay nada asignamos pasaporte
        If strcad = String.Empty Then
            CorregirLetrasTipoDocumentoPasaporte = "P"
            Exit Function
        End If

        If strTipoDoc.Length = 2 Then

            ' A trailing "<" means the result keeps just one letter. For example, "U<" gives "V",
            ' "X<" gives "P", and "P<" stays "P".
            If strTipoDoc.EndsWith("<") Then
                strCamp = strcad.Substring(0, 1)
                If strCamp <> "P" AndAlso strCamp <> "V" Then
                    If strCamp = "U" OrElse strCamp = "Y" OrElse strCamp = "W" Then
                        strCamp = "V"
                    Else
                        strCamp = "P"
                    End If
                End If
            Else
                ' Without "<", the second character is kept and only the first is remapped. For
                ' example, "YA" gives "VA" and "CD" gives "PD".
                If strTipoDoc.StartsWith("V") OrElse strTipoDoc.StartsWith("U") OrElse strTipoDoc.StartsWith("Y") OrElse strTipoDoc.StartsWith("W") Then
                    strCamp = "V" & strcad.Substring(1, 1)
                Else
                    strCamp = "P" & strcad.Substring(1, 1)
                End If
            End If
        Else
            ' Inputs of length one or three and more collapse to a single letter. For example, "W"
            ' gives "V" and "ABC" gives "P".
            If strTipoDoc.StartsWith("V") OrElse strTipoDoc.StartsWith("U") OrElse strTipoDoc.StartsWith("Y") OrElse strTipoDoc.StartsWith("W") Then
                strCamp = "V"
            Else
                strCamp = "P"
            End If
        End If

        CorregirLetrasTipoDocumentoPasaporte = strCamp

    End Function

    Public Function CorregirLetrasTipoDocumentoPResidencia(ByVal strcad As String) As String

        Dim strCamp As String
        Dim strTipoDoc As String

        strTipoDoc = strcad

        'Si no hay nada asignamos carta de residencia
        If strcad = String.Empty Then
            CorregirLetrasTipoDocumentoPResidencia = "IX"
            Exit Function
        End If

        If strTipoDoc.Length = 2 Then
            ' The "Q" test looks at the first character, unlike the others. For example, "QZ"
            ' gives "IR" and "AB" gives "IX".
            If strTipoDoc.EndsWith("R") OrElse strTipoDoc.EndsWith("P") OrElse strTipoDoc.EndsWith("B") OrElse strTipoDoc.StartsWith("Q") Then
                strCamp = "IR"
            Else
                strCamp = "IX"
            End If
        Else
            strCamp = "IX"
        End If

        CorregirLetrasTipoDocumentoPResidencia = strCamp

    End Function

    Public Function CorregirLetrasTipoDocumento_ePResidencia(ByVal strcad As String) As String

        Dim strCamp As String
        Dim strTipoDoc As String

        strTipoDoc = strcad

        'Si no hay nada asignamos carta de residencia
        If strcad = String.Empty Then
            CorregirLetrasTipoDocumento_ePResidencia = "IR"
            Exit Function
        End If

        If strTipoDoc.Length = 2 Then
            ' The tests run in order, so the first match wins. For example, "QM" gives "IR"
            ' because it starts with "Q", and "XM" gives "IM". Unmatched codes get "IR", the same
            ' as empty input.
            If strTipoDoc.EndsWith("R") OrElse strTipoDoc.EndsWith("P") OrElse strTipoDoc.EndsWith("B") OrElse strTipoDoc.StartsWith("Q") Then
                strCamp = "IR"
            ElseIf strTipoDoc.EndsWith("M") OrElse strTipoDoc.EndsWith("H") OrElse strTipoDoc.EndsWith("N") Then
                strCamp = "IM"
            ElseIf strTipoDoc.EndsWith("T") OrElse strTipoDoc.EndsWith("I") OrElse strTipoDoc.EndsWith("J") Then
                strCamp = "IT"
            Else
                strCamp = "IR"
            End If
        Else
            strCamp = "IR"
        End If


        CorregirLetrasTipoDocumento_ePResidencia = strCamp

    End Function


    Public Function CorregirLetrasTipoDocumentoExtranjeros(ByVal strcad As String) As String

        Dim strCamp As String
        Dim strTipoDoc As String

        strTipoDoc = strcad

        If strcad = String.Empty Then
            CorregirLetrasTipoDocumentoExtranjeros = "ID"
            Exit Function
        End If

        If strTipoDoc.Length = 2 Then
            ' The first character is returned as is, with no check, so "Z<" gives "Z".
            If strTipoDoc.EndsWith("<") Then
                strCamp = strTipoDoc.Substring(0, 1)
            Else
                ' Only these three codes pass through unchanged. Any other two-letter code, such
                ' as "AB", becomes "ID".
                If strTipoDoc <> "IX" AndAlso strTipoDoc <> "IR" AndAlso strTipoDoc <> "CP" Then
                    strCamp = "ID"
                Else
                    strCamp = strTipoDoc
                End If
            End If
        Else
            strCamp = "ID"
        End If

        CorregirLetrasTipoDocumentoExtranjeros = strCamp

    End Function

End Module
