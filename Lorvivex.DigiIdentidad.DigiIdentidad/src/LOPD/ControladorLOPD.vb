Imports System.IO
Imports System.Text
Imports Lorvivex.DigiIdentidad.Core

Namespace Global.Lorvivex.DigiIdentidad.LOPD

    ''' <summary>
    ''' The data-protection consent form printed after a document is accepted. Its RTF template lives
    ''' in the user's configuration folder, where the user edits it; the first use writes the plain
    ''' template below. The template takes the document's fields (###NOMBREPROPIO###,
    ''' ###NUMERODOCUMENTO###, ...) and ###FECHA###, the day it is printed.
    ''' </summary>
    Public Class ControladorLOPD

        Private Const NombrePlantilla As String = "PLANTILLA_LOPD.rtf"
        Private Const NombreDocumentoPrueba As String = "DOCUMENTO_LOPD_EJEMPLO_NO_USAR.rtf"

        Friend Const PlantillaPorDefecto As String =
            "{\rtf1\ansi\ansicpg1252\deff0{\fonttbl{\f0 Arial;}}" & vbCrLf &
            "\f0\fs20" & vbCrLf &
            "{\b\fs28 CL\'c1USULA DE PROTECCI\'d3N DE DATOS\par}" & vbCrLf &
            "\par" & vbCrLf &
            "D./D\'aa ###NOMBREPROPIO### ###NOMBREAPELLIDOPRIMERO### ###NOMBREAPELLIDOSEGUNDO###, con documento n\'famero ###NUMERODOCUMENTO###, " &
            "queda informado/a de que sus datos personales se incorporan a un fichero del responsable del tratamiento para gestionar su registro, " &
            "y presta su consentimiento a dicho tratamiento. Puede ejercer sus derechos de acceso, rectificaci\'f3n, supresi\'f3n y oposici\'f3n " &
            "dirigi\'e9ndose al responsable.\par" & vbCrLf &
            "\par" & vbCrLf &
            "Fecha: ###FECHA###\par" & vbCrLf &
            "\par" & vbCrLf &
            "Firma:\par" & vbCrLf &
            "}" & vbCrLf

        Friend ReadOnly Property RutaPlantilla As String
        Private ReadOnly _rutaDocumentoPrueba As String

        Public Sub New(ByVal directorioConfiguracion As String)
            RutaPlantilla = Path.Combine(directorioConfiguracion, NombrePlantilla)
            _rutaDocumentoPrueba = Path.Combine(directorioConfiguracion, NombreDocumentoPrueba)
        End Sub

        ''' <summary>Opens the template in the text editor.</summary>
        Public Sub EditarDocumento()
            AbrirEnEditor(ObtenerRutaPlantilla())
        End Sub

        ''' <summary>Writes the plain template afresh as the sample and opens it.</summary>
        Public Sub AbrirDocumentoPrueba()
            EscribirPlantilla(_rutaDocumentoPrueba)
            AbrirEnEditor(_rutaDocumentoPrueba)
        End Sub

        ''' <summary>Prints the template filled with a sample guest.</summary>
        Public Sub ImprimirDocumentoMuestra()
            ImprimirDocumento(New ntnDocumentoIdentidad() With {
                .NumeroDocumento = "00000000T",
                .TipoDeDocumento = ntnTipoDocumento.DNI,
                .NombrePropio = "Nombre",
                .NombreApellidoPrimero = "Ejemplo",
                .NombreApellidoSegundo = "Muestra"
            }, False)
        End Sub

        Public Sub ImprimirDocumento(ByVal documento As IntnDocumentoIdentidad, ByVal previsualizar As Boolean)
            Dim consentimiento = RellenarDocumento(documento)
            consentimiento.PrintDocument(previsualizar)
        End Sub

        ''' <summary>
        ''' The template filled with the document's fields and today's date, saved apart from it.
        ''' </summary>
        Friend Function RellenarDocumento(ByVal documento As IntnDocumentoIdentidad) As LOPD_Document
            Dim valores As New Dictionary(Of String, String)
            ParseIntnDocumentoIdentidad.ParseToValueDictionary(documento, valores)
            ParseCustomValue.ParseToValueDictionary("###FECHA###", Date.Today.ToString("dd/MM/yyyy"), valores)

            Dim consentimiento As New LOPD_Document(ObtenerRutaPlantilla())
            consentimiento.ReplaceDocumentValues(valores)
            consentimiento.SaveDocument()
            Return consentimiento
        End Function

        Private Function ObtenerRutaPlantilla() As String
            If Not File.Exists(RutaPlantilla) Then EscribirPlantilla(RutaPlantilla)
            Return RutaPlantilla
        End Function

        Private Shared Sub EscribirPlantilla(ByVal ruta As String)
            Directory.CreateDirectory(Path.GetDirectoryName(ruta))
            File.WriteAllText(ruta, PlantillaPorDefecto, Encoding.ASCII)
        End Sub

        Private Shared Sub AbrirEnEditor(ByVal ruta As String)
            Process.Start(New ProcessStartInfo("wordpad", """" & ruta & """"))
        End Sub

    End Class

End Namespace
