Imports System.IO
Imports System.Text

Namespace Global.Lorvivex.DigiIdentidad.LOPD

    ''' <summary>
    ''' An RTF template (consent clause or guest check-in form) filled with a document's values: the
    ''' placeholders are replaced in a copy, the copy is saved in the temporary folder and printed
    ''' from there, so the template itself keeps its placeholders.
    ''' </summary>
    Public Class LOPD_Document

        Private ReadOnly _rutaPlantilla As String
        Private _contenido As String

        ''' <summary>Where SaveDocument wrote the filled copy; empty until then.</summary>
        Friend ReadOnly Property RutaDocumentoGuardado As String = String.Empty

        Public Sub New(ByVal rutaPlantilla As String)
            _rutaPlantilla = rutaPlantilla
            ' RTF keeps every character above 127 as an escape, so the file reads as Latin-1 text.
            _contenido = File.ReadAllText(rutaPlantilla, Encoding.GetEncoding("iso-8859-1"))
        End Sub

        ''' <summary>
        ''' Each placeholder found is replaced by its value, written as RTF text.
        ''' </summary>
        Public Sub ReplaceDocumentValues(ByVal valores As Dictionary(Of String, String))
            For Each par In valores
                _contenido = _contenido.Replace(par.Key, TextoRtf(par.Value))
            Next
        End Sub

        Public Sub SaveDocument()
            _RutaDocumentoGuardado = Path.Combine(Path.GetTempPath(),
                                                  Path.GetFileNameWithoutExtension(_rutaPlantilla) & "_" & DateTime.Now.ToString("yyyyMMddHHmmssfff") & Path.GetExtension(_rutaPlantilla))
            File.WriteAllText(_RutaDocumentoGuardado, _contenido, Encoding.GetEncoding("iso-8859-1"))
        End Sub

        ''' <summary>
        ''' With preview the saved copy opens in the text editor, from where it is printed; without it
        ''' the copy goes straight to the default printer. SaveDocument must have run.
        ''' </summary>
        Public Sub PrintDocument(ByVal previsualizar As Boolean)
            If previsualizar Then
                Process.Start(New ProcessStartInfo("wordpad", """" & RutaDocumentoGuardado & """"))
            Else
                Process.Start(New ProcessStartInfo(RutaDocumentoGuardado) With {.Verb = "print", .UseShellExecute = True, .CreateNoWindow = True})
            End If
        End Sub

        ''' <summary>
        ''' Backslash and braces are escaped, a line break becomes \line and a character outside
        ''' ASCII becomes \uN? (for example "Ñ" gives "\u209?").
        ''' </summary>
        Friend Shared Function TextoRtf(ByVal texto As String) As String
            Dim sb As New StringBuilder()
            For Each c As Char In If(texto, String.Empty)
                Select Case c
                    Case "\"c, "{"c, "}"c
                        sb.Append("\"c).Append(c)
                    Case vbLf(0)
                        sb.Append("\line ")
                    Case vbCr(0)
                    Case Else
                        If AscW(c) > 127 Then
                            sb.Append("\u").Append(CShort(AscW(c) - If(AscW(c) > 32767, 65536, 0)).ToString()).Append("?"c)
                        Else
                            sb.Append(c)
                        End If
                End Select
            Next
            Return sb.ToString()
        End Function

    End Class

End Namespace
