' Works out, from the front image path of an acknowledgement-of-receipt document, its sede,
' notificador, result date, scan date and counter. It also builds file names in the same pattern.
' The path is matched against regular expressions that expect ...\sede\notificador\ followed by a
' dated JPG name. When none fits, the sede, notificador and date extractors decide instead. Sede
' and notificador taken from the path are kept only if the matching folder appears in the lists
' given by the shared sede and notificador loaders.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Lorvivex.DigiIdentidad.OMR.Acuses

Public Class AcuseReciboHelper

    ''' <summary>
    ''' Result of ExtraerItemsAcuseReciboPath. An empty string or Nothing means the value could not
    ''' be found or failed validation.
    ''' </summary>
    Public Class ItemsAcusePath
        Public Property Sede As String = String.Empty
        Public Property Notificador As String = String.Empty
        Public Property FechaResultado As Date? = Nothing
        Public Property FechaEscaneo As Date? = Nothing
        Public Property Contador As String = String.Empty
    End Class

    ''' <summary>
    ''' Instance field initializers run in declaration order, so this loader must stay declared
    ''' above the objects built from it; otherwise they would receive Nothing. All of them share
    ''' this one instance.
    ''' </summary>
    Private _cargadorSedes As New AcuseReciboCargadorDeSedes
    Private _cargadorNotificadores As New AcuseReciboCargadorDeNotificadores(_cargadorSedes)
    Private _extractorSede As New AcuseReciboExtractorSede(_cargadorSedes)
    Private _extractorNotificador As New AcuseReciboExtractorNotificador(_extractorSede, _cargadorNotificadores)
    Private _extractorFecha As New AcuseReciboExtractorFechaArchivo()

    ''' <summary>
    ''' Looks for the known OMR model whose Id equals the sede name exactly. If there is none, it
    ''' falls back to the model whose Id is "general" in any letter case.
    ''' </summary>
    Public Function ObtenerIdModeloDeSede(nombreSede As String) As String
        Dim omr As New OMR.Acuses.OMR
        Dim registro = omr.GetKnowModels.FirstOrDefault(Function(mkm) mkm.Id = nombreSede)
        If registro Is Nothing Then
            registro = omr.GetKnowModels.FirstOrDefault(Function(mkmf) mkmf.Id.ToLower = "general")
        End If
        Return registro.Id
    End Function

    ''' <summary>
    ''' Joins both dates as yyyyMMdd with underscores and left-pads the counter with zeros to three
    ''' characters, so counter "7" gives "..._007.jpg". Longer counters are kept whole.
    ''' </summary>
    Public Function BuildFileName(fechaResultado As Date, fechaEscaneo As Date, contador As String) As String
        Return fechaResultado.ToString("yyyyMMdd") & "_" & fechaEscaneo.ToString("yyyyMMdd") & "_" & contador.PadLeft(3, "0"c) & ".jpg"
    End Function

    Public Function ExtraerItemsAcuseReciboPath(item As Core.IntnDocumentoIdentidad) As ItemsAcusePath
        Dim ret As New ItemsAcusePath With {.Sede = String.Empty, .Notificador = String.Empty, .FechaResultado = Nothing, .Contador = String.Empty}

        Dim fechaResultado As String = String.Empty
        Dim fechaEscaneo As String = String.Empty
        Dim parentPath As String = String.Empty
        Dim pathSede As String
        Dim pathNotificador As String

        ' The patterns are not anchored, and the greedy parentPath group makes sede and
        ' notificador the last two folder names before the file name.
        Const RE_PATH_SEDE_NOTIFICADOR As String = "(?<parentPath>.*)\\(?<sede>.*)\\(?<notificador>.*)\\"
        Const RE_FECHA_CONTADOR As String = "(?<fechaResultado>\d{8})[_-](?<contador>.*).(?<extension>jpg)"
        Const RE_FECHA_FECHA_CONTADOR As String = "(?<fechaResultado>\d{8})[_-](?<fechaEscaneo>\d{8})[_-](?<contador>.*).(?<extension>jpg)"
        Const RE_LOTE_FECHA_FECHA_CONTADOR As String = "(?<lote>\d+_)?(?<fechaResultado>\d{8})[_-](?<fechaEscaneo>\d{8})[_-](?<contador>.*).(?<extension>jpg)"

        Dim oldMatcher As Match = Regex.Match(item.RutaImagenAnverso, RE_PATH_SEDE_NOTIFICADOR & RE_FECHA_CONTADOR)
        Dim recentMatcherSinFechaLote As Match = Regex.Match(item.RutaImagenAnverso, RE_PATH_SEDE_NOTIFICADOR & RE_LOTE_FECHA_FECHA_CONTADOR)
        Dim recentMatcher As Match = Regex.Match(item.RutaImagenAnverso, RE_PATH_SEDE_NOTIFICADOR & RE_FECHA_FECHA_CONTADOR)

        ' The optional-lot form is tried first, then the two-date form, then the older one-date
        ' form.
        If recentMatcherSinFechaLote.Success Then
            parentPath = recentMatcherSinFechaLote.Groups("parentPath").Value
            ret.Sede = recentMatcherSinFechaLote.Groups("sede").Value
            ret.Notificador = recentMatcherSinFechaLote.Groups("notificador").Value
            fechaResultado = recentMatcherSinFechaLote.Groups("fechaResultado").Value
            fechaEscaneo = recentMatcherSinFechaLote.Groups("fechaEscaneo").Value

            ' For a name such as 3_<date>_<date>_045.jpg, the lot group is "3_" and the counter is
            ' "045", so Contador becomes "3_045". Without a lot, Contador is just "045".
            Dim sLote = recentMatcherSinFechaLote.Groups("lote").Value
            Dim sContador = recentMatcherSinFechaLote.Groups("contador").Value
            ret.Contador = String.Empty
            If String.IsNullOrEmpty(sLote) = False Then
                If sLote.StartsWith("_") Or sLote.StartsWith("-") Then sLote = sLote.Substring(1)
                If sLote.EndsWith("_") Or sLote.EndsWith("-") Then sLote = sLote.Substring(0, sLote.Length - 1)
                ret.Contador = sLote & "_"
            End If

            ' Strips one leading and one trailing separator that the loose counter group may have
            ' captured.
            If sContador.StartsWith("_") Or sContador.StartsWith("-") Then sContador = sContador.Substring(1)
            If sContador.EndsWith("_") Or sContador.EndsWith("-") Then sContador = sContador.Substring(0, sContador.Length - 1)
            ret.Contador &= sContador

        ElseIf recentMatcher.Success Then
            parentPath = recentMatcher.Groups("parentPath").Value
            ret.Sede = recentMatcher.Groups("sede").Value
            ret.Notificador = recentMatcher.Groups("notificador").Value
            fechaResultado = recentMatcher.Groups("fechaResultado").Value
            fechaEscaneo = recentMatcher.Groups("fechaEscaneo").Value
            ret.Contador = recentMatcher.Groups("contador").Value
        ElseIf oldMatcher.Success Then
            parentPath = oldMatcher.Groups("parentPath").Value
            ret.Sede = oldMatcher.Groups("sede").Value
            ret.Notificador = oldMatcher.Groups("notificador").Value
            fechaResultado = oldMatcher.Groups("fechaResultado").Value
            ' Older names carry a single date, so FechaEscaneo ends up Nothing in the parsing
            ' below.
            fechaEscaneo = Nothing
            ret.Contador = oldMatcher.Groups("contador").Value
        Else
            ' No pattern matched, so the extractors decide. The early return skips the folder
            ' checks and the date parsing below.
            ret.Sede = _extractorSede.ExtraerSede(item)
            ret.Notificador = _extractorNotificador.Extraer(item)
            ret.FechaResultado = _extractorFecha.ExtraerFecha(item)
            ret.FechaEscaneo = Nothing
            Return ret
        End If

        ' Rebuilds the full folder paths so they can be compared as full paths with the directory
        ' lists.
        pathSede = IO.Path.Combine(parentPath, ret.Sede)
        pathNotificador = IO.Path.Combine(pathSede, ret.Notificador)

        ' Images already under the doubtful folder are checked against the doubtful sede folders;
        ' all others are checked against the regular ones.
        Dim sedesDisponibles As List(Of String) = If(AlmacenDudosos.PathEnDudosos(item.RutaImagenAnverso), _cargadorSedes.ListarDirectoriosSedesDudosos(), _cargadorSedes.ListarDirectoriosDeSedes())
        Dim notificadoresDisponibles As List(Of String)

        ' List.Contains compares strings exactly, so any difference in letter case or separators
        ' clears the sede.
        If sedesDisponibles.Contains(pathSede) = False Then
            ret.Sede = String.Empty
        End If
        ' A notificador is kept only under a validated sede, because its folders are listed per
        ' sede path.
        If String.IsNullOrEmpty(ret.Sede) Then
            ret.Notificador = String.Empty
        Else
            notificadoresDisponibles = _cargadorNotificadores.ListarDirectoriosDeNotificadoresPorPathSede(pathSede)
            If notificadoresDisponibles.Contains(pathNotificador) = False Then
                ret.Notificador = String.Empty
            End If
        End If

        If String.IsNullOrEmpty(fechaResultado) Then
            ret.FechaResultado = Nothing
        Else
            Dim stringFormat As String = "yyyyMMdd"
            Dim regionalSettings = System.Globalization.CultureInfo.CreateSpecificCulture("es-ES")
            Dim fechaDateTimeTemp As Date = Nothing
            ' Parsing is exact, so eight digits that are not a real date (for example month 13)
            ' leave FechaResultado as Nothing rather than throwing.
            If Date.TryParseExact(fechaResultado, stringFormat, regionalSettings, DateTimeStyles.None, fechaDateTimeTemp) Then
                ret.FechaResultado = fechaDateTimeTemp
            Else
                ret.FechaResultado = Nothing
            End If
        End If
        If String.IsNullOrEmpty(fechaEscaneo) Then
            ret.FechaEscaneo = Nothing
        Else
            Dim stringFormat As String = "yyyyMMdd"
            Dim regionalSettings = System.Globalization.CultureInfo.CreateSpecificCulture("es-ES")
            Dim fechaDateTimeTemp As Date = Nothing
            If Date.TryParseExact(fechaEscaneo, stringFormat, regionalSettings, DateTimeStyles.None, fechaDateTimeTemp) Then
                ret.FechaEscaneo = fechaDateTimeTemp
            Else
                ret.FechaEscaneo = Nothing
            End If
        End If

        Return ret
    End Function

    ''' <summary>
    ''' These properties return the very instances used above, so callers work with the same loaders
    ''' and extractors.
    ''' </summary>
    Public ReadOnly Property CargadorSedes() As AcuseReciboCargadorDeSedes
        Get
            Return _cargadorSedes
        End Get
    End Property

    Public ReadOnly Property CargadorNotificadores() As AcuseReciboCargadorDeNotificadores
        Get
            Return _cargadorNotificadores
        End Get
    End Property

    Public ReadOnly Property ExtractorSede() As AcuseReciboExtractorSede
        Get
            Return _extractorSede
        End Get
    End Property

    Public ReadOnly Property ExtractorNotificador() As AcuseReciboExtractorNotificador
        Get
            Return _extractorNotificador
        End Get
    End Property

    Public ReadOnly Property ExtractorFecha() As AcuseReciboExtractorFechaArchivo
        Get
            Return _extractorFecha
        End Get
    End Property

End Class
