' Builds and prints a travellers' report as HTML from an editable template in the configuration
' folder, falling back to the embedded one. GetReportAsHTML loads the template and replaceValues
' fills its ### placeholders from the settings held by ControlHoteles and from the document;
' PrintReport saves the result to a temporary file and prints it. Filling the report number goes
' through ControlHoteles.ObtenerArchivo, so producing a report can create today's register file
' and advance the saved counter.
Imports System.Windows.Forms
Imports System.IO

Public Class ReportsHoteles

    Private Property printer As WebPagePrinter
    Private Property ControlHoteles As ControlHoteles
    Private Property TemplateName As String
    Private Property TemplatePath As String
    Private Property hlpTipoDoc As HelperTransformaciones


    Public Sub New()
        printer = New WebPagePrinter
        ControlHoteles = New ControlHoteles()
        TemplateName = "parteviajeros.html"
        TemplatePath = Path.Combine(Path.GetDirectoryName(ControlHoteles.PathDelFicheroDeConfiguracion), TemplateName)
        hlpTipoDoc = New HelperTransformaciones
    End Sub

    Public Function GetReportAsHTML(Documento As Core.ntnDocumentoIdentidad, fechaEntrada As Date) As String
        Dim result As String

        ' A missing template is replaced by the embedded copy, and a save is attempted so it can
        ' be edited later.
        If Not (File.Exists(TemplatePath)) Then
            result = My.Resources.parteviajeros
            TrySaveTemplateToDisk()
        Else
            result = File.ReadAllText(TemplatePath)
        End If

        result = replaceValues(result, Documento, fechaEntrada)

        Return result
    End Function

    Public Sub PrintReport(Documento As Core.ntnDocumentoIdentidad, fechaEntrada As Date, showPreview As Boolean)
        Dim template As String = GetReportAsHTML(Documento, fechaEntrada)
        ' Every call overwrites the same temp.html in the temporary folder.
        Dim tempFileName As String = Path.GetTempPath + "temp.html"

        Using writer As New StreamWriter(tempFileName, False, System.Text.Encoding.UTF8)
            writer.Write(template)
        End Using

        If Not showPreview Then
            ' PrintPage loads the file in a WebBrowser and prints once loading completes.
            PrintPage(tempFileName)
        Else
            Dim pagePrinter As New WebPagePrinter
            pagePrinter.Print(tempFileName)
        End If

    End Sub

    Private Function replaceValues(result As String, Documento As Core.ntnDocumentoIdentidad, fechaEntrada As Date) As String
        Dim config = ControlHoteles.LeerConfiguracion()

        ' String.Replace removes the placeholder when the value is Nothing, so missing fields
        ' print blank.
        result = result.Replace("###CIF###", config.CIFEstablecimiento)
        Dim num As String = GetNumberAndLine()
        result = result.Replace("###ParteNum###", num)
        result = result.Replace("###NOMBREESTABLECIMIENTO###", config.NombreHotel)
        result = result.Replace("###MUNICIPIO###", config.Municipio)
        result = result.Replace("###PROVINCIA###", config.Provincia)
        result = result.Replace("###NUMDOC###", Documento.NumeroDocumento)
        result = result.Replace("###TIPODOC###", hlpTipoDoc.GetTipoDocumentoHotel(Documento.TipoDeDocumento))
        result = result.Replace("###FECHAEXP###", Documento.FechaExpedicion)
        result = result.Replace("###APE1###", Documento.NombreApellidoPrimero)
        result = result.Replace("###APE2###", Documento.NombreApellidoSegundo)
        result = result.Replace("###NOMVISITANTE###", Documento.NombrePropio)
        result = result.Replace("###SEXO###", hlpTipoDoc.GetSexoVisitante(Documento.Sexo))
        result = result.Replace("###FECHANACIMIENTO###", Documento.FechaNacimiento)
        result = result.Replace("###PAIS###", Documento.Nacion)
        ' Only the entry date is reformatted; the document's dates are copied as they stand.
        result = result.Replace("###FECHAENTRADA###", fechaEntrada.ToString("ddMMyyyy"))
        Return result
    End Function

    Private Sub PrintPage(uri As String)
        Dim browser As WebBrowser = New WebBrowser
        ' The page loads asynchronously, so printing waits for DocumentCompleted, whose handler
        ' also disposes the control.
        AddHandler browser.DocumentCompleted, AddressOf PrintDocument
        browser.Url = New Uri(uri)
    End Sub

    Private Sub PrintDocument(sender As Object, e As WebBrowserDocumentCompletedEventArgs)
        Dim browser As WebBrowser = CType(sender, WebBrowser)
        browser.Print()
        browser.Dispose()
    End Sub

    Private Sub TrySaveTemplateToDisk()
        Try
            File.WriteAllText(TemplatePath, My.Resources.parteviajeros)
        Catch ex As Exception
            'keep silent. Not critical.
        End Try
    End Sub

    ''' <summary>
    ''' The number is the register file extension without the dot, a dash and the line count, header
    ''' included, at least 1: a file ending in .007 with three lines gives "007-3".
    ''' </summary>
    Private Function GetNumberAndLine() As String
        Dim rutaArchivo = ControlHoteles.ObtenerArchivo(ControlHoteles.LeerConfiguracion)

        Dim result As Integer = File.ReadAllLines(rutaArchivo).Count

        If result < 1 Then result = 1
        Return System.IO.Path.GetExtension(rutaArchivo).Replace(".", String.Empty) & "-" & result.ToString
    End Function

End Class
