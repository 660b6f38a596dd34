' Writes one semicolon-separated line per document into a daily CSV file for each office.
' ObtenerArchivo fills the NombreArchivo template with the office and today's local date, and
' creates the folder if needed. crearLineaDeDatos formats the fields, and GenerarCSV opens the
' file to create or append and writes the line.
Imports System.IO
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.OMR.Acuses

Public Class AcuseReciboGeneradorCSV

  Dim NombreArchivo As String = "##SEDE##_##FECHA##.csv"

  ''' <summary>
  ''' Genera una linea en un archivo cvs
  ''' </summary>
  ''' <param name="documento"></param>
  ''' <remarks>nombreArchivoCSV=nombreSede_dia_mes_anio.csv, cada linea
  ''' Sede;notificador;Tipo de Acuse;Numero de DNI;Fecha introducida;Fecha escaneo </remarks>
  Public Sub GenerarCSV(documento As IntnDocumentoIdentidad, Optional dudoso As Boolean = False)
    Dim writer As StreamWriter
    Dim RutaDelArchivo As String = ObtenerArchivo(documento, dudoso)
    Dim linea As String = crearLineaDeDatos(documento)

    If File.Exists(RutaDelArchivo) Then
      writer = File.AppendText(RutaDelArchivo)
    Else
      writer = File.CreateText(RutaDelArchivo)
    End If

    writer.WriteLine(linea)
    writer.Close()
    writer.Dispose()

  End Sub

  Friend Function ObtenerArchivo(documento As IntnDocumentoIdentidad, Optional dudoso As Boolean = False) As String

    ' Uses local time, so calls on the same local day share one file per office.
    Dim dia As String = DateTime.Now.ToString("dd_MM_yyyy")

    Dim NombreDelArchivo As String = NombreArchivo.Replace("##FECHA##", dia).Replace("##SEDE##", documento.ResultadoAcuseRecibo.Sede)


    Dim DirectorioCsv As String = OpcionesCarpetas.Default.PathCarpetaCSV
    ' Doubtful documents go into a subfolder named after the office, which keeps them apart from
    ' the regular file that has the same name.
    If dudoso Then
      DirectorioCsv = Path.Combine(DirectorioCsv, documento.ResultadoAcuseRecibo.Sede)
    End If
    If Not Directory.Exists(DirectorioCsv) Then
      Directory.CreateDirectory(DirectorioCsv)
    End If
    Return Path.Combine(DirectorioCsv, NombreDelArchivo)
  End Function


  Private Function crearLineaDeDatos(documento As IntnDocumentoIdentidad) As String
    Dim acuseRecibo As AcuseRecibo = documento.ResultadoAcuseRecibo
    Dim separador As String = ";"
    ' The result code is converted to an integer and padded to two digits, so 3 becomes "03";
    ' values of 10 and above are left unchanged.
    Dim tipoRechazo = CType(acuseRecibo.Casillas.Resultado, Integer).ToString.PadLeft(2, "0")

    Dim Respuesta As String = acuseRecibo.Sede & separador &
                acuseRecibo.Notificador & separador &
                tipoRechazo & separador &
                documento.NumeroDocumento & separador &
                acuseRecibo.FechaResultado.Value.ToString("yyyyMMdd") & separador &
                acuseRecibo.FechaEscaneo.Value.ToString("yyyyMMdd")

    Return Respuesta
  End Function

End Class
