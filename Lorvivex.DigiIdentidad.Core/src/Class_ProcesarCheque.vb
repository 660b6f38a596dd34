' Reads the CMC7 magnetic-ink line of a cheque from an image handle and stores the raw line, its
' confidence, the reader result and a readable summary on the shared document object.
' ObtenerChequeCaraAnt obtains and configures a reader, reads the line and grades it by global
' confidence. construirObsevaciones turns the parsed fields into text using the check-type
' descriptions built in the constructor. Any exception clears the stored number, confidence and
' observations and is reported as ErrorProcesar.
Imports System.IO
Imports Lorvivex.CMC7Reader.Interfaces
Imports System.Text
Imports Lorvivex.DigiIdentidad.OMR.Acuses

Friend Class Class_ProcesarCheque

    Private Property _DNI As ntnDocumentoIdentidad

    Private Property _DicEnumsDesc As Dictionary(Of EnumCheckType, String)

    Public Sub New(DNI As Object)

        ' Descriptions for the check types the reader reports. construirObsevaciones indexes this
        ' map directly, so a type not listed throws, and the caller turns that into ErrorProcesar.
        _DicEnumsDesc = New Dictionary(Of EnumCheckType, String) From {
            {EnumCheckType.NotDefined, "Desconocido"},
            {EnumCheckType.Carburante, "Carburante"},
            {EnumCheckType.CurrentAccount, "Cuenta Corriente"},
            {EnumCheckType.CurrentAccountNR, "Cuenta Corriente No Residente"},
            {EnumCheckType.Bank, "Bancario"},
            {EnumCheckType.BankNR, "Bancario No Residente"},
            {EnumCheckType.Salary, "Nómina"},
            {EnumCheckType.Trip, "Viaje"},
            {EnumCheckType.DebitNotelCC, "Pagaré CC"},
            {EnumCheckType.DebitNoteCCNR, "Pagaré CC no Residente"},
            {EnumCheckType.DomicilePayment, "Pago Domiciliado"},
            {EnumCheckType.DomicilePaymentNR, "Pago Domiciliado No Residente"}
        }

        _DNI = CType(DNI, ntnDocumentoIdentidad)

    End Sub

    Friend Function ObtenerChequeCaraAnt(ptrImage As Integer, ImagenParcial As Boolean) As Resultado

        Dim res As New Resultado
        res.Codigo = EResultado.Correcto

        Try

            Dim CMC7Reader As ICMC7Reader

            Dim f As New CMC7Factory

            Try

                ' The factory is tried first; if it throws, the reader is created through COM by
                ' its ProgID and given the same pattern file.
                CMC7Reader = f.GetCMC7Reader(IO.Path.Combine(Configuracion.Configuracion.RutaPatrones(), "patterns.bin"))

            Catch ex As Exception
                CMC7Reader = CType(CreateObject("Lorvivex.CMC7Reader.LectorCMC7"), ICMC7Reader)
                CMC7Reader.PatternFilePath = IO.Path.Combine(Configuracion.Configuracion.RutaPatrones(), "patterns.bin")
            End Try

            ' Must run before reading so that special symbols come back as the characters checked
            ' later, notably « at index 13.
            ConfigurarLector(CMC7Reader)

            Dim lect As ICMC7Read

            If ImagenParcial Then
                lect = CMC7Reader.ReadCMC7FromPartialImage(ptrImage)
            Else
                lect = CMC7Reader.ReadCMC7(ptrImage)
            End If

            ' A reader-reported error is returned as a license problem with the reader's own
            ' message, before any document field is written.
            If lect.Error Then
                res.Codigo = EResultado.LicenseProblem
                res.Texto = lect.ErrorMessage
                Return res
            End If

            Dim cheque As String = ""

            cheque = lect.RawRead

            ' The raw line, separators included, is what gets stored as the document number.
            _DNI.NumeroDocumento = cheque

            'limpiamos la cadena
            cheque = cheque.Replace("_", "")
            cheque = cheque.Replace("-", "")

            _DNI.ResultadoCheque = lect

            ' Confidence bands: below 25, no CMC7 line is assumed and the method stops with only
            ' the raw number and reader result stored. From 25 to 77 the read is flagged as
            ' partial but still fully stored. At 78 or more the status stays Correcto.
            If lect.GlobalConfidence < 25 Then
                res.Codigo = EResultado.ErrorOCR
                res.Texto = "No se ha detectado una la línea con carácteres CMC7"
                Return res
            End If

            If lect.GlobalConfidence < 78 Then
                res.Codigo = EResultado.ErrorCMC7LecturaParcial
                res.Texto = "Se ha detectado un CMC7, pero no se ha leído correctamente"
            End If

            ' Replaces a left chevron at the fourteenth position with a right chevron; the length
            ' check keeps index 13 in range.
            If (_DNI.NumeroDocumento.Length > 13) AndAlso (_DNI.NumeroDocumento(13) = "«") Then
                _DNI.NumeroDocumento = _DNI.NumeroDocumento.Remove(13, 1).Insert(13, "»")
            End If

            _DNI.NumeroDocumentoConfianza = Convert.ToInt32(lect.GlobalConfidence)
            _DNI.Observaciones = construirObsevaciones(lect)

        Catch ex As Exception
            ' Clears the fields written above so that a failed read leaves no partial number,
            ' confidence or summary behind.
            _DNI.NumeroDocumento = String.Empty
            _DNI.NumeroDocumentoConfianza = 0
            _DNI.Observaciones = String.Empty
            res.Codigo = EResultado.ErrorProcesar
            res.Texto = "Error al procesar cheque (ObtenerChequeCaraAnt)"
        End Try

        Return res

    End Function

    ''' <summary>
    ''' One line per field: type description, number, bank, office, account, then the four check
    ''' digits joined with slashes.
    ''' </summary>
    Private Function construirObsevaciones(lectura As ICMC7Read) As String
        Dim sb As New StringBuilder

        sb.AppendLine("Tipo de Cheque: " & _DicEnumsDesc(lectura.EnumCheckType).Trim)
        sb.AppendLine("Numero: " & lectura.CheckNumber.Trim)
        sb.AppendLine("Entidad: " & lectura.Bank.Trim)
        sb.AppendLine("Oficina: " & lectura.Office.Trim)
        sb.AppendLine("Cuenta: " & lectura.AccountNumber.Trim)
        sb.AppendLine("Dígitos de  Control: " & lectura.DCCheckNumber.ToString.Trim & "/" & lectura.DCIdentificationCode & "/" & lectura.DCBankAndOffice & "/" & lectura.DCAccountNumber)

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Maps each CMC7 special symbol to the character that appears in RawRead.
    ''' </summary>
    Private Sub ConfigurarLector(lector As ICMC7Reader)
        lector.ConfigureSpecialCharacter(EnumCMC7.SlashingSymbol, "/")
        lector.ConfigureSpecialCharacter(EnumCMC7.DashSymbol, "-")
        lector.ConfigureSpecialCharacter(EnumCMC7.LeftShevronSymbol, "«")
        lector.ConfigureSpecialCharacter(EnumCMC7.Transit, "*")
    End Sub

End Class
