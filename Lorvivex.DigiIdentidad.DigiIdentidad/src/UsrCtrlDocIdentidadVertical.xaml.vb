' A WPF user control that shows one identity document for review. CargarDocumento binds a
' ntnDocumentoIdentidad and keeps a clone of it as the originally read values. It then highlights
' fields whose confidence is below the threshold or whose two readings disagree, and raises a list
' of warnings. The operator edits the bound fields or takes the second-face reading with the small
' buttons. Accept, cancel, discard and delete each end by raising a bubbling routed event;
' accepting first validates, turns edited-versus-clone differences into dictionary terms and
' corrections (directly or after a confirmation window), and runs the hotel and LOPD steps. The
' field panel can be swapped for an acuse panel, and the font size follows the control's height.
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Collections.ObjectModel
Imports Lorvivex.DigiIdentidad.Integracion
Imports Lorvivex.DigiIdentidad.Core
Imports System.Windows
Imports System.Windows.Media.Animation
Imports Lorvivex.DigiIdentidad.Core.Diccionarios
Imports Lorvivex.DigiIdentidad.Repositorio
Imports Lorvivex.DigiIdentidad.DigiIdentidad.ControladorVisibilidadUCDocIdentidad
Imports System.Windows.Controls
Imports Lorvivex.DigiIdentidad.Hoteles
Imports Lorvivex.DigiIdentidad.Core.Extensiones
Imports Lorvivex.DigiIdentidad.LOPD
Imports Lorvivex.DigiIdentidad.OMR.Acuses
Imports Lorvivex.DigiIdentidad.Localization.LocalizeResources

'''<summary>
'''Esta clase representa a un control que presenta informacion utilizando texto
'''y de forma vertical. Hay tres grupos de información diferenciados. En un 
'''extremo un combo a partir del que se elige el tipo de documento de identidad.
'''A partir de esa selección se mostrarán uno o más cajones de texto y opcionalmente
'''los botones de aceptar, cancelar, descartar y eliminar.
'''</summary>
<System.Reflection.Obfuscation(Feature:="renaming", ApplyToMembers:=True)> _
<System.Reflection.Obfuscation(Feature:="properties renaming")> _
Partial Public Class UsrCtrlDocIdentidadVertical
    Inherits System.Windows.Controls.UserControl
    Implements IUsrCtrlDocIdentidad

    ''' <summary>
    ''' Items for the sex combo. Their descriptive text is resolved from resources once, when the
    ''' control is constructed, so it stays in that language until LocalizeGenreCombox rewrites it.
    ''' </summary>
    Public Property ContentComboGenre As List(Of AyudaEnumerado) = New List(Of AyudaEnumerado) From {
        New AyudaEnumerado() With {.ID = ntnSexo.Masculino, .TextoDescriptivo = GetString(ResourceKeys.ntnSexoMasculino)},
        New AyudaEnumerado() With {.ID = ntnSexo.Femenino, .TextoDescriptivo = GetString(ResourceKeys.ntnSexoFemenino)}
    }

    ''' <summary>
    ''' Maps each sex value to its resource key so LocalizeGenreCombox can look the text up again.
    ''' An item whose ID has no entry here would make that lookup throw KeyNotFoundException.
    ''' </summary>
    Private Shared Property GenreDic As Dictionary(Of ntnSexo, String) = New Dictionary(Of ntnSexo, String) From {
        {ntnSexo.Masculino, ResourceKeys.ntnSexoMasculino},
        {ntnSexo.Femenino, ResourceKeys.ntnSexoFemenino}
    }
    ''' <summary>
    ''' Rewrites each existing item's text from the current resources, keyed through GenreDic by the
    ''' item ID. The same item instances are kept and only their TextoDescriptivo changes.
    ''' </summary>
    Public Sub LocalizeGenreCombox()
        For Each element In ContentComboGenre
            element.TextoDescriptivo = GetString(GenreDic(element.ID))
        Next
    End Sub

    Public Property SerializarAlAceptar As Boolean = False

    ''' <summary>
    ''' Read-only view of whether the Aceptar, Cancelar, Descartar and Eliminar buttons are
    ''' currently Visible. It is updated only by the private MostrarBotones(Visibility) overload.
    ''' </summary>
    Public ReadOnly Property MostrandoBotones As Boolean
        Get
            Return Me._MostrandoBotones
        End Get
    End Property
    Private Property _MostrandoBotones As Boolean = True


    'Variable que utilizan los trigger de aviso de fechas para que el mensaje solo salte una vez
    Private Property bAvisoFechaExp As Boolean = False
    Private Property bAvisoFechaNac As Boolean = False

    ''' <summary>
    ''' True while a document is being loaded. ComboTipoDoc_SelectionChanged ignores one selection
    ''' change while this is set and then clears it, so a type change made by CargarDocumento does
    ''' not raise CambioDeDocumento. reset sets it back to True.
    ''' </summary>
    Private Property CambioDoc As Boolean = True
    ''' <summary>
    ''' Document bound as DataContext and edited through the fields. ObtenerDocumento returns this
    ''' instance, and the dictionary methods compare its values against CopiaInicialDocumento.
    ''' </summary>
    Private Property DocumentoActual As ntnDocumentoIdentidad
    ''' <summary>
    ''' Clone taken at load time, before any edit. Its values act as the originally read text, and
    ''' differences between them and the edited values become dictionary corrections.
    ''' </summary>
    Private Property CopiaInicialDocumento As ntnDocumentoIdentidad

    ''' <summary>
    ''' Zero-width grid length used to collapse the second-reading and icon columns of the name and
    ''' surname rows.
    ''' </summary>
    Private ReadOnly AnchoCero As New GridLength(0)
    ''' <summary>
    ''' Confidence threshold. A field whose confidence is strictly below 50 is highlighted, so 49
    ''' highlights and 50 does not.
    ''' </summary>
    Private ReadOnly NivelDeDesconfianza As Integer = 50

    ''' <summary>
    ''' Builds a fresh list of every highlightable field on each access, so callers always get the
    ''' current control instances. NoResaltarNingúnCampo still skips Nothing entries.
    ''' </summary>
    Private ReadOnly Property CamposResaltables As List(Of IHighligh)
        Get
            Return New List(Of IHighligh)() From {
                                        txtDNI,
                                        txtNombre,
                                        txtNombrePropioBis,
                                        txtApellido1,
                                        txtApellido1CaraB,
                                        txtApellido2,
                                        txtApellido2CaraB,
                                        txtFechaCaducidad,
                                        dateFechaExpedicion,
                                        cmbTrigrama,
                                        cmbNacion,
                                        txtLugarNacimiento,
                                        txtFechaNacimiento,
                                        txtNombrePadres,
                                        txtDomicilio,
                                        txtLocalidad,
                                        cmbProvincias,
                                        cmbProvinciaNacimiento
            }
        End Get
    End Property

    ''' <summary>
    ''' Key lists for the province, trigram and country combos. LlenarCombos replaces all three with
    ''' new collections built from the dictionaries and reassigns the combo ItemsSource there, since
    ''' the combos keep whatever instance they were given.
    ''' </summary>
    Public Property _Provincias As ObservableCollection(Of String)
    Public Property _Trigramas As ObservableCollection(Of String)
    Public Property _Paises As ObservableCollection(Of String)
    Public Property MostrandoFotoYFirma As Boolean = True

    ''' <summary>
    ''' Set once LlenarCombos has run, so the combo lists are built only on the first
    ''' CargarDocumento.
    ''' </summary>
    Private Property _CombosLlenos As Boolean = False

    '''<summary>
    ''' Esta propiedad permite comprobar si el combobox de provincias contiene listado de paises o no
    '''</summary>
    Private Property _ModoPaisEnProvinciaNacimiento As Object = False

    ''' <summary>
    ''' Serves both as a start-up counter and as the last font size applied. It is 0 before the
    ''' first SizeChanged, 1 after it and 2 once scaling starts; afterwards it holds the font size
    ''' chosen by CambiarFuenteSize.
    ''' </summary>
    Private dbFuenteSise As Double = 0

#Region "Constructor"
    ''' <summary>
    ''' Created with this control so it can show or hide fields by document type;
    ''' OcultarCamposPorTipo is its only user here.
    ''' </summary>
    Private Property ControladorVisibilidadCampos As ControladorVisibilidadCamposUCDocIdentidad = New ControladorVisibilidadCamposUCDocIdentidad(Me)
    ''' <summary>
    ''' Buttons start disabled until a document is loaded, because reset is what re-enables them.
    ''' The type combo loses its NoAdmitido and AcuseRecibo entries here, and the cast in those
    ''' methods requires the XAML ItemsSource to be an IEnumerable(Of EnumerationMember).
    ''' </summary>
    Public Sub New()

        InitializeComponent()

        cmbProvincias.ItemsSource = _Provincias
        cmbProvinciaNacimiento.ItemsSource = _Provincias
        cmbTrigrama.ItemsSource = _Trigramas

        dateFechaExpedicion.DisplayDateEnd = Date.Today
        dateFechaExpedicion.DisplayDateEnd = Date.Today

        EstablecerEstadobotones(False)

        RemoveDocumentoIdentidadEnumerable()
        Me.RemoveNoAdmitidoEnumerable()
        Me.RemoveAcuseReciboEnumerable()

        'Guardo el contenedor inicial de los campos del documento de identidad
        If IsNothing(Me.placeHolder) Then
            ' The first child is kept so SalirDeModoAcudeDeRecibo can put the original fields back
            ' after EntrarEnModoAcudeDeRecibo has cleared the panel.
            Me.placeHolder = PanelDeCampos.Children(0)
        End If

    End Sub


    ''' <summary>
    ''' Rebuilds the combo source as a new list without NoAdmitido. Assigning a new list, rather
    ''' than editing the old one, makes the combo reload its items. If the entry is already gone,
    ''' this just reassigns an equal list.
    ''' </summary>
    Public Sub RemoveDocumentoIdentidadEnumerable()
        Dim TipoEnumerables As List(Of EnumerationMember)

        TipoEnumerables = CType(ComboTipoDoc.ItemsSource, IEnumerable(Of EnumerationMember)).ToList
        TipoEnumerables = TipoEnumerables.Where(Function(f) f.Value <> ntnTipoDocumento.NoAdmitido).ToList
        ComboTipoDoc.ItemsSource = TipoEnumerables
    End Sub

    ''' <summary>
    ''' Applies the same NoAdmitido filter as RemoveDocumentoIdentidadEnumerable, again by assigning
    ''' a new filtered list.
    ''' </summary>
    Public Sub RemoveNoAdmitidoEnumerable()
        Dim TipoEnumerables As List(Of EnumerationMember)

        TipoEnumerables = CType(ComboTipoDoc.ItemsSource, IEnumerable(Of EnumerationMember)).ToList
        TipoEnumerables = TipoEnumerables.Where(Function(f) f.Value <> ntnTipoDocumento.NoAdmitido).ToList
        ComboTipoDoc.ItemsSource = TipoEnumerables
    End Sub
    ''' <summary>
    ''' Same filtering pattern, dropping the AcuseRecibo entry so the combo no longer offers that
    ''' type.
    ''' </summary>
    Public Sub RemoveAcuseReciboEnumerable()
        Dim TipoEnumerables As List(Of EnumerationMember)

        TipoEnumerables = CType(ComboTipoDoc.ItemsSource, IEnumerable(Of EnumerationMember)).ToList
        TipoEnumerables = TipoEnumerables.Where(Function(f) f.Value <> ntnTipoDocumento.AcuseRecibo).ToList
        ComboTipoDoc.ItemsSource = TipoEnumerables
    End Sub


    ''' <summary>
    ''' Removes the Cheque entry by the same rebuild-and-reassign pattern. AddCheckEnumerable puts
    ''' it back.
    ''' </summary>
    Public Sub removeCheckEnumerable()
        Dim enumerationMembers As List(Of EnumerationMember)

        enumerationMembers = CType(ComboTipoDoc.ItemsSource, IEnumerable(Of EnumerationMember)).ToList
        enumerationMembers = enumerationMembers.Where(Function(f) f.Value <> ntnTipoDocumento.Cheque).ToList
        ComboTipoDoc.ItemsSource = enumerationMembers

    End Sub

    ''' <summary>
    ''' Adds Cheque only when it is absent, so repeated calls never duplicate it. The entry is
    ''' appended at the end without re-sorting, unlike the barcode entries.
    ''' </summary>
    Public Sub AddCheckEnumerable()
        Dim enumerationMembers As List(Of EnumerationMember)

        enumerationMembers = CType(ComboTipoDoc.ItemsSource, IEnumerable(Of EnumerationMember)).ToList
        If Not enumerationMembers.Any(Function(f) f.Value = ntnTipoDocumento.Cheque) Then

            enumerationMembers.Add(New EnumerationMember() With {.Value = ntnTipoDocumento.Cheque, .Description = GetString(ResourceKeys.UsrCtrlDocIdentidadVertical_AddCheckEnumerable_ChequeDescription)})
            ComboTipoDoc.ItemsSource = enumerationMembers

        End If


    End Sub

    ''' <summary>
    ''' Keeps only values below CodigoDeBarras1D or above CodigoQR. This removes every enum value
    ''' from 1D through QR inclusive in a single filter, the same range ValidarCampos treats as
    ''' barcodes.
    ''' </summary>
    Public Sub removeCodeBarEnumerable()
        Dim enumerationMembers As List(Of EnumerationMember)

        enumerationMembers = CType(ComboTipoDoc.ItemsSource, IEnumerable(Of EnumerationMember)).ToList
        enumerationMembers = enumerationMembers.Where(Function(f) f.Value < ntnTipoDocumento.CodigoDeBarras1D Or f.Value > ntnTipoDocumento.CodigoQR).ToList
        ComboTipoDoc.ItemsSource = enumerationMembers

    End Sub
    ''' <summary>
    ''' Uses the presence of the 1D entry as the marker for the whole group. When it is missing, all
    ''' four barcode types are added and the list is sorted by enum value so they take their numeric
    ''' place. When 1D is present, nothing is added even if others of the group are missing.
    ''' </summary>
    Public Sub AddCodeBarEnumerable()
        Dim enumerationMembers As List(Of EnumerationMember)

        enumerationMembers = CType(ComboTipoDoc.ItemsSource, IEnumerable(Of EnumerationMember)).ToList
        If Not enumerationMembers.Any(Function(f) f.Value = ntnTipoDocumento.CodigoDeBarras1D) Then
            enumerationMembers.Add(New EnumerationMember() With {.Value = ntnTipoDocumento.CodigoDeBarras1D, .Description = GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_AddCodeBarEnumerable_Codigo1D)})
            enumerationMembers.Add(New EnumerationMember() With {.Value = ntnTipoDocumento.CodigoDataMatrix, .Description = GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_AddCodeBarEnumerable_CodigoDataMatrix)})
            enumerationMembers.Add(New EnumerationMember() With {.Value = ntnTipoDocumento.CodigoPDF417, .Description = GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_AddCodeBarEnumerable_CodigoPDF417)})
            enumerationMembers.Add(New EnumerationMember() With {.Value = ntnTipoDocumento.CodigoQR, .Description = GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_AddCodeBarEnumerable_CodigoQR)})

            enumerationMembers = enumerationMembers.OrderBy(Function(f) f.Value).ToList
            ComboTipoDoc.ItemsSource = enumerationMembers
        End If
    End Sub


    ''' <summary>
    ''' False maps to Hidden rather than Collapsed, so the four buttons keep their layout space and
    ''' the fields around them do not move.
    ''' </summary>
    Public Sub MostrarBotones(ByVal DeboMostrar As Boolean)
        If DeboMostrar Then
            MostrarBotones(Windows.Visibility.Visible)
        Else
            MostrarBotones(Windows.Visibility.Hidden)
        End If
    End Sub

    ''' <summary>
    ''' Main entry for showing a document, and the order of steps matters. The clone is taken before
    ''' anything can change the document. reset clears the previous document's highlights and column
    ''' states before the new checks run, and DataContext is set before the steps that read control
    ''' text (tooltips, warnings). Acuse documents skip all of this and go to the acuse panel, which
    ''' EntrarEnModoAcudeDeRecibo must have installed. CambioDoc is cleared at the end of both
    ''' paths.
    ''' </summary>
    Public Sub CargarDocumento(ByVal Documento As ntnDocumentoIdentidad)


        CambioDoc = True       '-> Deshabilitamos el evento de SelectionChanged cuando se cargan los datos

        DocumentoActual = Documento
        ' A clone, not a reference: later edits change Documento while the clone keeps the values
        ' as read, which RealizarGestionDeDiccionarios compares against on accept.
        CopiaInicialDocumento = Documento.Clone

        If Documento.TipoDeDocumento = ntnTipoDocumento.AcuseRecibo Then
            CargarDocumentoAcuseRecibo(Documento)
            reset()
            CambioDoc = False
            Return
        End If
        reset()

        ' The combo lists are built lazily on the first load, and always before DataContext is
        ' set.
        If Not _CombosLlenos Then LlenarCombos()


        'cargamos los datos en el documento
        Me.DataContext = DocumentoActual

        CargarDocumento_SeccionCombos(Documento)
        EstablecerComboProvinciaNacimiento(Documento)

        RealizarCorrecciones()

        ActualizarToolTip()
        ControlDiccionarioOffice()

        CalcularAvisos()
        CambioDoc = False

    End Sub

    ''' <summary>
    ''' Switches the birth-province combo between the province list and the country list to match
    ''' the document, and only when the mode actually changes. Clearing DataContext and setting it
    ''' again makes every binding re-read the document, so the combo's value is matched against the
    ''' list it now holds.
    ''' </summary>
    Private Sub EstablecerComboProvinciaNacimiento(ByVal Documento As ntnDocumentoIdentidad)
        If Documento.ProvinciaNacimientoEsUnPais Then
            If Not _ModoPaisEnProvinciaNacimiento Then
                cmbProvinciaNacimiento.ItemsSource = _Paises
                _ModoPaisEnProvinciaNacimiento = True
                Me.DataContext = Nothing
                Me.DataContext = DocumentoActual
            End If
        Else
            If _ModoPaisEnProvinciaNacimiento Then
                cmbProvinciaNacimiento.ItemsSource = _Provincias
                _ModoPaisEnProvinciaNacimiento = False
                Me.DataContext = Nothing
                Me.DataContext = DocumentoActual

            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the keys of the Provincias, Trigramas and Paises dictionaries into new observable
    ''' collections and reassigns every combo source. The birth-province combo starts on provinces,
    ''' which matches the initial False of _ModoPaisEnProvinciaNacimiento.
    ''' </summary>
    Private Sub LlenarCombos()
        Dim coleccionProvincias As ObservableCollection(Of String)
        coleccionProvincias = New ObservableCollection(Of String)(Provincias.ObtenerListaDeClaves())
        _Provincias = coleccionProvincias
        _Trigramas = New ObservableCollection(Of String)(Trigramas.ObtenerListaDeClaves)
        _Paises = New ObservableCollection(Of String)(Paises.ObtenerListaDeClaves)
        cmbProvincias.ItemsSource = _Provincias
        cmbProvinciaNacimiento.ItemsSource = _Provincias
        cmbTrigrama.ItemsSource = _Trigramas
        cmbNacion.ItemsSource = _Paises

        _CombosLlenos = True

    End Sub

    ''' <summary>
    ''' Returns the control to its neutral per-document state: no highlights and both readings
    ''' visible for name and surnames (the Correccion methods collapse them again when the readings
    ''' agree). It also enables the buttons, re-arms the one-time date messages and raises an empty
    ''' warnings list so listeners clear theirs.
    ''' </summary>
    Private Sub reset()
        NoResaltarNingúnCampo()
        MostrarDosCamposNombre()
        MostrarDosCamposApellido1()
        MostrarDosCamposApellido2()
        EstablecerEstadobotones(True)
        CambioDoc = True
        bAvisoFechaExp = False
        bAvisoFechaNac = False
        RaiseResetAvisos()
    End Sub

    ''' <summary>
    ''' In acuse mode the call is passed to the acuse panel and the buttons are disabled. Otherwise
    ''' a blank document goes through the full CargarDocumento pipeline, which enables the buttons,
    ''' and they are then disabled again. The result is visible but disabled buttons.
    ''' </summary>
    Public Sub DescargarDocumento()

        If Me.ModoAcuseReciboActivado Then
            CType(Me.PanelDeCampos.Children(0), UsrCtrlAcuseRecibos).DescargarDocumento()
            Me.EstablecerEstadobotones(False)
            Return
        End If
        CargarDocumento(New ntnDocumentoIdentidad)
        MostrarBotones(True)
        EstablecerEstadobotones(False)
        RaiseResetAvisos()


    End Sub

    ''' <summary>
    ''' Highlights a province combo whose document value is not among the known keys. The residence
    ''' province is looked up only among provinces. The birth province falls back to the country
    ''' list, so a birth province that holds a country name is not highlighted.
    ''' </summary>
    Private Sub CargarDocumento_SeccionCombos(ByVal Documento As ntnDocumentoIdentidad)
        Dim ProvComboBox As String
        Dim ProvNacComboBox As String

        ProvComboBox = (From f In _Provincias Where f = DocumentoActual.Provincia).SingleOrDefault
        ProvNacComboBox = (From f In _Provincias Where f = DocumentoActual.ProvinciaNacimiento).SingleOrDefault

        If IsNothing(ProvNacComboBox) Then
            'No la hemos encontrado en provincias, miramos en paises
            ProvNacComboBox = (From f In _Paises Where f = DocumentoActual.ProvinciaNacimiento).SingleOrDefault
        End If

        If IsNothing(ProvComboBox) Then
            ResaltarCampo(cmbProvincias)
        Else
            EliminarResaltoCampo(cmbProvincias)
        End If

        If IsNothing(ProvNacComboBox) Then
            ResaltarCampo(cmbProvinciaNacimiento)
        Else
            EliminarResaltoCampo(cmbProvinciaNacimiento)
        End If

    End Sub

    ''' <summary>
    ''' Returns the live document object, not a copy. In acuse mode with a read barcode, the barcode
    ''' value is copied into NumeroDocumento first, so each call overwrites any number typed by
    ''' hand.
    ''' </summary>
    Public Function ObtenerDocumento() As ntnDocumentoIdentidad
        If Me.ModoAcuseReciboActivado AndAlso Not IsNothing(DocumentoActual.ResultadoAcuseRecibo.CodigoBarras) Then
            DocumentoActual.NumeroDocumento = DocumentoActual.ResultadoAcuseRecibo.CodigoBarras.Valor
        End If
        Return DocumentoActual
    End Function

#End Region

#Region "Correcciones"


    ''' <summary>
    ''' Applies the confidence-based highlighting field by field, then the per-type field
    ''' visibility. The Correccion methods both set and clear highlights, so running this again
    ''' recomputes them from the document.
    ''' </summary>
    Private Sub RealizarCorrecciones()

        CorrecionNumeroDoc()
        CorreccionLocalidad()
        CorreccionNombre()
        CorreccionApellido1()
        CorreccionApellido2()
        CorreccionTrigrama()
        CorreccionFechas()
        OcultarCamposPorTipo()


    End Sub


    ''' <summary>
    ''' A Nothing number leaves the highlight as reset left it, which is cleared. Otherwise the
    ''' confidence alone decides.
    ''' </summary>
    Private Sub CorrecionNumeroDoc()

        If Not IsNothing(DocumentoActual.NumeroDocumento) Then
            If DocumentoActual.NumeroDocumentoConfianza < NivelDeDesconfianza Then
                ResaltarCampo(txtDNI)
            Else
                EliminarResaltoCampo(txtDNI)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Same rule as the document number: a Nothing locality keeps the cleared state from reset,
    ''' otherwise confidence decides.
    ''' </summary>
    Private Sub CorreccionLocalidad()
        If Not IsNothing(DocumentoActual.Localidad) Then
            If DocumentoActual.LocalidadConfianza < NivelDeDesconfianza Then
                ResaltarCampo(txtLocalidad)
            Else
                EliminarResaltoCampo(txtLocalidad)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The name is highlighted on confidence alone, unlike the surnames, which also flag
    ''' disagreement between the two readings. The second column is collapsed when the readings are
    ''' equal or there is no second reading.
    ''' </summary>
    Private Sub CorreccionNombre()

        If DocumentoActual.NombrePropioConfianza < NivelDeDesconfianza Then
            ResaltarCampo(txtNombre)
            ResaltarCampo(txtNombrePropioBis)
        Else
            EliminarResaltoCampo(txtNombre)
            EliminarResaltoCampo(txtNombrePropioBis)
        End If

        ' Si el nombre del DNI, sea el que sea, coincide con la lectura
        '  en el cajon B, no hace falta indicar ninguna correccion de nombres.
        If DocumentoActual.NombrePropio = DocumentoActual.NombrePropioBis OrElse
            IsNothing(DocumentoActual.NombrePropioBis) Then

            MostrarSoloUnCampoNombre()
        End If

    End Sub

    ''' <summary>
    ''' Highlights both first-surname fields when confidence is below the threshold or the two
    ''' readings differ. For example, confidence 80 with differing readings is still highlighted. Or
    ''' evaluates both comparisons every time.
    ''' </summary>
    Private Sub CorreccionApellido1()

        If DocumentoActual.NombreApellidoPrimeroConfianza < NivelDeDesconfianza Or
            DocumentoActual.NombreApellidoPrimero <> (DocumentoActual.NombreApellidoPrimeroBis) Then
            ResaltarCampo(txtApellido1)
            ResaltarCampo(txtApellido1CaraB)
        Else
            EliminarResaltoCampo(txtApellido1)
            EliminarResaltoCampo(txtApellido1CaraB)
        End If

        ' Si el apellido del DNI, sea el que sea, coincide con la lectura
        '  en el cajon B, no hace falta indicar ninguna correccion de  apellidos.
        If DocumentoActual.NombreApellidoPrimero = DocumentoActual.NombreApellidoPrimeroBis Then
            MostrarSoloUnCampoApellido1()
        End If


    End Sub

    ''' <summary>
    ''' Same rule as the first surname, applied to the second surname and its second-face reading;
    ''' the extra column collapses only when both readings are equal.
    ''' </summary>
    Private Sub CorreccionApellido2()

        If DocumentoActual.NombreApellidoSegundoConfianza < NivelDeDesconfianza Or
            DocumentoActual.NombreApellidoSegundo <> DocumentoActual.NombreApellidoSegundoBis Then
            ResaltarCampo(txtApellido2)
            ResaltarCampo(txtApellido2CaraB)
        Else
            EliminarResaltoCampo(txtApellido2)
            EliminarResaltoCampo(txtApellido2CaraB)
        End If

        If DocumentoActual.NombreApellidoSegundo = DocumentoActual.NombreApellidoSegundoBis Then
            MostrarSoloUnCampoApellido2()
        End If

    End Sub

    ''' <summary>
    ''' One confidence value drives both the trigram and nation combos, which the SelectionChanged
    ''' handlers keep in step with each other.
    ''' </summary>
    Private Sub CorreccionTrigrama()
        If DocumentoActual.CodigoPaisConfianza < NivelDeDesconfianza Then
            ResaltarCampo(cmbTrigrama)
            ResaltarCampo(cmbNacion)
        Else
            EliminarResaltoCampo(cmbTrigrama)
            EliminarResaltoCampo(cmbNacion)
        End If
    End Sub

    ''' <summary>
    ''' Each date is highlighted when its text fails to parse in the current culture or its
    ''' confidence is below 50. Expiry and birth use Date.TryParse and issue date uses IsDate. Both
    ''' depend on the culture's date format, so the same text can pass in one culture and be
    ''' highlighted in another.
    ''' </summary>
    Private Sub CorreccionFechas()
        Dim fecha As Date
        Dim blnFechaBuena As Boolean

        blnFechaBuena = Date.TryParse(DocumentoActual.FechaCaducidad, fecha)
        If Not blnFechaBuena Or DocumentoActual.FechaCaducidadConfianza < NivelDeDesconfianza Then
            ResaltarCampo(txtFechaCaducidad)
        Else
            EliminarResaltoCampo(txtFechaCaducidad)
        End If

        If Not IsDate(DocumentoActual.FechaExpedicion) Or DocumentoActual.FechaExpedicionConfianza < NivelDeDesconfianza Then
            ResaltarCampo(dateFechaExpedicion)

        Else
            EliminarResaltoCampo(dateFechaExpedicion)
        End If

        blnFechaBuena = Date.TryParse(DocumentoActual.FechaNacimiento, fecha)
        If Not blnFechaBuena Or DocumentoActual.FechaNacimientoConfianza < NivelDeDesconfianza Then
            ResaltarCampo(txtFechaNacimiento)

        Else
            EliminarResaltoCampo(txtFechaNacimiento)
        End If
    End Sub

#End Region

#Region "Gestion Diccionarios"

    ''' <summary>
    ''' Collapses each run of two or more plain spaces into one, so "ANA   MARIA" becomes "ANA
    ''' MARIA". Tabs and line breaks are left alone, which keeps the later line-break splits of
    ''' localities working. Regex.Replace throws on Nothing, so callers pass trimmed or empty
    ''' strings.
    ''' </summary>
    Private Function QuitarEspaciosEnBlancoDuplicados(ByVal cadena As String) As String
        Dim regexObj As Regex
        Dim strModificada As String
        Dim regexOption As RegexOptions

        regexOption = RegexOptions.None
        regexObj = New Regex("[ ]{2,}", regexOption)
        strModificada = regexObj.Replace(cadena, " ")

        Return strModificada
    End Function

    ''' <summary>
    ''' Runs every dictionary handler against one shared collection. Handlers write directly to a
    ''' dictionary when confirmation is off for that kind of change and only queue items when it is
    ''' on. Queued items are de-duplicated and shown together in one confirmation window. Returns
    ''' False only when that window is cancelled, which stops RaiseAceptarEvent before the hotel
    ''' step; entries already written without confirmation stay written.
    ''' </summary>
    Private Function RealizarGestionDeDiccionarios() As Boolean

        'Montamos la coleccion de terminos y correcciones 
        Dim coleccionTerminosCorrecciones As New ObservableCollection(Of TerminoCorreccionesDic)
        GestionarDiccionarioNombresPropios(coleccionTerminosCorrecciones)
        GestionarDiccionarioNombresPadres(coleccionTerminosCorrecciones)
        GestionarDiccionarioApellidos(coleccionTerminosCorrecciones)
        GestionarDiccionarioLocalidad(coleccionTerminosCorrecciones)
        GestionarDiccionarioProvincias(coleccionTerminosCorrecciones)
        GestionarDicccionarioVias(coleccionTerminosCorrecciones)

        If coleccionTerminosCorrecciones.Count > 0 Then
            Dim listaEliminaciones As New List(Of Integer)
            Dim indice As Integer

            'Hay que eliminar de la coleccion los terminos que estan repetidos. Realizo la busqueda

            indice = 0
            ' An item is marked for removal when some other, not yet marked item has the same
            ' dictionary and term and either the same two corrections or this item has no
            ' corrections. The unmarked check keeps one survivor: with identical items at 0 and 1,
            ' item 0 is marked because of item 1, and item 1 then skips the marked item 0 and
            ' stays.
            For Each itemPrincipal As TerminoCorreccionesDic In coleccionTerminosCorrecciones
                Dim indiceSecundario As Integer
                indiceSecundario = 0
                For Each itemSecundario As TerminoCorreccionesDic In coleccionTerminosCorrecciones
                    If (indice <> indiceSecundario) Then
                        If (Not listaEliminaciones.Contains(indiceSecundario)) Then
                            If (itemPrincipal.Diccionario = itemSecundario.Diccionario AndAlso
                                itemPrincipal.Termino = itemSecundario.Termino) Then
                                If (itemPrincipal.Correccion1 = itemSecundario.Correccion1 AndAlso
                                    itemPrincipal.Correccion2 = itemSecundario.Correccion2) OrElse
                                    (String.IsNullOrEmpty(itemPrincipal.Correccion1) AndAlso String.IsNullOrEmpty(itemPrincipal.Correccion2)) Then
                                    If Not listaEliminaciones.Contains(indice) Then
                                        listaEliminaciones.Add(indice)
                                    End If
                                End If

                            End If
                        End If
                    End If
                    indiceSecundario += 1
                Next

                indice += 1
            Next

            'Borramos los elementos duplicados basandonos en la lista de eliminaciones, de baja a alta
            indice = 0
            ' Indices were recorded in ascending order, so each removal shifts the later items one
            ' place to the left. Subtracting the running count compensates: marks {1, 3} remove
            ' position 1 and then position 2.
            For Each valorEliminar As Integer In listaEliminaciones
                coleccionTerminosCorrecciones.RemoveAt(valorEliminar - indice)
                indice += 1
            Next

            'Formamos la ventana preguntando si agregar o no
            Dim ventanaConfirmar As New ConfirmarAgregarDiccionarios(coleccionTerminosCorrecciones, DocumentoActual)
            Dim valor As Boolean?
            valor = ventanaConfirmar.ShowDialog()
            If Not valor Then
                'El usuario ha querido cancelar la operacion
                ventanaConfirmar.Close()
                Return False
            End If
            ventanaConfirmar.Close()

        End If


        Return True

    End Function

    ''' <summary>
    ''' Both the birth place and the home locality feed the same confirmation collection.
    ''' </summary>
    Private Sub GestionarDiccionarioLocalidad(ByRef colec As ObservableCollection(Of TerminoCorreccionesDic))
        GestionarDiccionarioLugarDeNacimiento(colec)
        GestionarDiccionarioLugarDeDomicilio(colec)
    End Sub

#Region "Gestion Diccionario Nombres Propios"

    ''' <summary>
    ''' Gestiona las busquedas en los diccionarios de un Nombre Propio.
    ''' Normalmente se necesita buscar el Nombre Propio Final, mas una
    ''' correccion de nombre inicial, ya que no siempre coinciden. En el resto
    ''' de ocasiones es suficiente con buscar y gestionar el Nombre Propio final.
    ''' </summary>
    ''' <param name="coleccion">Coleccion que almacena lo que se debe preguntar al usuario.</param>
    ''' <param name="nombreFinal">Campo rellenado por el usuario.</param>
    ''' <param name="nombreInicial1">Campo inicial de un Documento.</param>
    ''' <param name="nombreInicial2">Campo inicial adicional de un Documento.</param>
    Private Function GestionarNombrePropio(ByRef coleccion As ObservableCollection(Of TerminoCorreccionesDic), ByVal nombreFinal As String,
                                           ByVal nombreInicial1 As String, ByVal nombreInicial2 As String) As Boolean
        ' CreadoNuevoTermino records that the term was just added, so a correction for it is
        ' handled without asking ExisteCorreccion. The DebeConfirmar flags record what must go to
        ' the confirmation list instead of being written. The return value is True only when the
        ' dictionary itself was changed, telling the caller a save is needed.
        Dim ActualizacionDiccionario As Boolean = False

        Dim CreadoNuevoTermino As Boolean = False
        Dim DebeConfirmarTermino As Boolean = False
        Dim DebeConfirmarCorreccion1 As Boolean = False
        Dim DebeConfirmarCorreccion2 As Boolean = False

        'Buscamos si existe el termino
        If Not NombresPropios.ExisteClave(nombreFinal) Then
            'El termino buscado no existe
            If OpcionesDiccionarios.Default.ConfirmarAgregarTerminos Then
                'Esta seleccionada la opcion de preguntar antes de aniadir los terminos
                DebeConfirmarTermino = True

            Else
                'Si no hay que preguntar si hay que aniadir o no, actualizamos el diccionario
                NombresPropios.CrearNuevaClave(nombreFinal)
                CreadoNuevoTermino = True
                ActualizacionDiccionario = True
            End If
        End If

        'Buscamos si existe la correccion nombreInicial1
        If Not String.IsNullOrEmpty(nombreInicial1) AndAlso nombreInicial1 <> nombreFinal Then
            ' A reading that is itself a known name is never stored as a correction of another
            ' name. For example, a reading that already exists as a key is skipped even if it
            ' differs from the final name.
            If Not NombresPropios.ExisteClave(nombreInicial1) Then
                'Comprobamos si he tenido que preguntar por el termino, o si acabo de crearle
                If (DebeConfirmarTermino OrElse CreadoNuevoTermino OrElse
                        Not NombresPropios.ExisteCorreccion(nombreFinal, nombreInicial1)) Then
                    If OpcionesDiccionarios.Default.ConfirmarAgregarCorrecciones Then
                        'Si esta activado el check de confirmar antes de crear, preguntamos
                        DebeConfirmarCorreccion1 = True
                    Else
                        ' When terms need confirmation but corrections do not, the term is created
                        ' here on demand so the correction has a key. DebeConfirmarTermino is then
                        ' cleared so the same term is not also queued.
                        If Not NombresPropios.ExisteClave(nombreFinal) Then
                            NombresPropios.CrearNuevaClave(nombreFinal)
                            CreadoNuevoTermino = True
                            DebeConfirmarTermino = False
                        End If

                        'EL termino ya existe o lo he creado, añado la correccion
                        NombresPropios.AnadirNuevaCorreccion(nombreFinal, nombreInicial1)
                        ActualizacionDiccionario = True
                    End If
                End If
            End If
        End If


        'Buscamos si existe la correccion nombreInicial2
        If Not String.IsNullOrEmpty(nombreInicial2) AndAlso nombreInicial2 <> nombreFinal AndAlso nombreInicial2 <> nombreInicial1 Then
            ' The second reading is skipped when it equals the final name or the first reading, so
            ' one misreading is never offered twice.
            If Not NombresPropios.ExisteClave(nombreInicial2) Then
                'Comprobamos si he tenido que preguntar por el termino, o si acabo de crearle
                If (DebeConfirmarTermino OrElse CreadoNuevoTermino OrElse
                        Not NombresPropios.ExisteCorreccion(nombreFinal, nombreInicial2)) Then
                    If OpcionesDiccionarios.Default.ConfirmarAgregarCorrecciones Then
                        'Si esta activado el check de confirmar antes de crear, preguntamos
                        DebeConfirmarCorreccion2 = True
                    Else
                        If Not NombresPropios.ExisteClave(nombreFinal) Then
                            NombresPropios.CrearNuevaClave(nombreFinal)
                            CreadoNuevoTermino = True
                            DebeConfirmarTermino = False
                        End If

                        'EL termino ya existe o lo he creado
                        NombresPropios.AnadirNuevaCorreccion(nombreFinal, nombreInicial2)
                        ActualizacionDiccionario = True
                    End If
                End If
            End If
        End If

        'Si he estado preguntando antes de aniadir, guardo los terminos y correcciones para que el usuario decida
        If (OpcionesDiccionarios.Default.ConfirmarAgregarTerminos OrElse
            OpcionesDiccionarios.Default.ConfirmarAgregarCorrecciones) Then
            ' At most one entry per word: the term alone, the term with one reading, or the term
            ' with both readings.
            If DebeConfirmarTermino AndAlso Not DebeConfirmarCorreccion1 AndAlso Not DebeConfirmarCorreccion2 Then
                coleccion.Add(New TerminoCorreccionesDic(GetPropertyName(Of IDiccionarioGenerico)(Function() NombresPropios), nombreFinal))

            ElseIf DebeConfirmarCorreccion1 AndAlso Not DebeConfirmarCorreccion2 Then

                coleccion.Add(New TerminoCorreccionesDic(GetPropertyName(Of IDiccionarioGenerico)(Function() NombresPropios), nombreFinal, nombreInicial1))
            ElseIf DebeConfirmarCorreccion1 Then
                If DebeConfirmarCorreccion2 Then
                    ' Both readings are pending, so a single entry carries the term with both
                    ' corrections.
                    coleccion.Add(New TerminoCorreccionesDic(GetPropertyName(Of IDiccionarioGenerico)(Function() NombresPropios), nombreFinal, nombreInicial1, nombreInicial2))
                End If
            ElseIf DebeConfirmarCorreccion2 Then
                coleccion.Add(New TerminoCorreccionesDic(GetPropertyName(Of IDiccionarioGenerico)(Function() NombresPropios), nombreFinal, nombreInicial2))
            End If
        End If

        If ActualizacionDiccionario Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Almacena los nombres propios en los diccionarios segun lo establecido en el DI,
    ''' los campos chequeados son: item.NombrePropio y item.NombrePropioBis.
    ''' Cada nombre se separa por espacios y se gestiona cada palabra con su
    ''' correccion correspondiente.
    ''' </summary>
    Private Sub GestionarDiccionarioNombresPropios(ByRef coleccion As ObservableCollection(Of TerminoCorreccionesDic))
        ' The final value comes from the edited document and the readings from the clone. A
        ' Nothing clone field becomes an empty string, so splitting it yields no words.
        Dim NombreFinal, NombreIni1, NombreIni2 As String
        Dim ExistenCambiosEnDiccionarios As Boolean

        If String.IsNullOrEmpty(DocumentoActual.NombrePropio) Then
            Return
        End If

        If OpcionesDiccionarios.Default.NoUsarDiccionarios Then
            Return
        End If

        'Prepara las nombres propios que se van a procesar (busca los diccionarios)
        NombreFinal = DocumentoActual.NombrePropio.Trim()
        NombreIni1 = If(CopiaInicialDocumento.NombrePropio Is Nothing, String.Empty, CopiaInicialDocumento.NombrePropio.Trim())
        NombreIni2 = If(CopiaInicialDocumento.NombrePropioBis Is Nothing, String.Empty, CopiaInicialDocumento.NombrePropioBis.Trim())

        'Eliminamos los espacios duplicados
        NombreFinal = QuitarEspaciosEnBlancoDuplicados(NombreFinal)
        NombreIni1 = QuitarEspaciosEnBlancoDuplicados(NombreIni1)
        NombreIni2 = QuitarEspaciosEnBlancoDuplicados(NombreIni2)

        'Estos valores indican si existen cambios en los diccionarios
        ExistenCambiosEnDiccionarios = False

        'Prepara las busquedas
        Dim cadFinal, cadIni1, cadIni2 As String
        cadFinal = String.Empty
        cadIni1 = String.Empty
        cadIni2 = String.Empty

        'Se divide cada nombre en partes para gestionar cada palabra (si se dan decisiones multiples en los
        'diccionarios, notifica todos las decisiones con la misma ventana)

        Dim arrFinal As List(Of String) = NombreFinal.Split(New String() {" "}, StringSplitOptions.RemoveEmptyEntries).ToList()
        Dim arrCorIni1 As List(Of String) = NombreIni1.Split(New String() {" "}, StringSplitOptions.RemoveEmptyEntries).ToList()
        Dim arrCorIni2 As List(Of String) = NombreIni2.Split(New String() {" "}, StringSplitOptions.RemoveEmptyEntries).ToList()

        ' Eliminamos de la busqueda todos los articulos (DE, DEL, EL, LA, LOS, LAS, Y, SAN, DOS, DA)
        Dim NuevaColeccion As New List(Of String)

        ' Articles are removed from each list separately before pairing, so position c pairs the
        ' c-th remaining word of the final name with the c-th of each reading. "MARIA DEL PILAR"
        ' against "MARIA DEL PILAP" pairs MARIA with MARIA and PILAR with PILAP.
        For Each cad As String In arrFinal
            If Not EsArticulo(cad) Then
                NuevaColeccion.Add(cad)
            End If
        Next

        arrFinal = NuevaColeccion
        NuevaColeccion = New List(Of String)

        For Each cad As String In arrCorIni1
            If Not EsArticulo(cad) Then
                NuevaColeccion.Add(cad)
            End If
        Next

        arrCorIni1 = NuevaColeccion
        NuevaColeccion = New List(Of String)

        For Each cad As String In arrCorIni2
            If Not EsArticulo(cad) Then
                NuevaColeccion.Add(cad)
            End If
        Next

        arrCorIni2 = NuevaColeccion


        ' A reading with fewer words than the final name contributes empty strings for the missing
        ' positions, which GestionarNombrePropio treats as no correction. Reading words beyond the
        ' final name's count are ignored, and final words shorter than three characters are
        ' skipped.
        For c As Integer = 0 To arrFinal.Count - 1
            cadIni1 = String.Empty
            cadIni2 = String.Empty

            cadFinal = arrFinal(c).Trim()

            If arrCorIni1.Count > c Then
                cadIni1 = arrCorIni1(c).Trim()
            End If

            If arrCorIni2.Count > c Then
                cadIni2 = arrCorIni2(c).Trim()
            End If

            'Realizamos las actividades de busqueda para cada nombre propio separado. Filtramos para no traer 
            'palabras menores de 3 caracteres, como los articulos
            If Not String.IsNullOrEmpty(cadFinal) Then
                If cadFinal.Length >= 3 Then
                    If GestionarNombrePropio(coleccion, cadFinal, cadIni1, cadIni2) Then
                        ExistenCambiosEnDiccionarios = True
                    End If
                End If
            End If
        Next

        ' Saved once, after all words, and only when some word actually changed the dictionary.
        ' Items that were only queued for confirmation do not trigger a save here.
        If ExistenCambiosEnDiccionarios Then
            'Guardamos los cambios efectuados en los diccionarios
            NombresPropios.Guardar()
        End If

    End Sub

    ''' <summary>
    ''' Looks the word up with IndexOf in the comma-joined article text, so the result is True
    ''' whenever the word occurs as a substring of that text. IndexOf throws on Nothing, and the
    ''' catch turns that into False.
    ''' </summary>
    Public Function EsArticulo(strcad As String) As Boolean
        Dim ExisteData As Boolean = False
        Try

            If "DE,DEL,EL,LA,LOS,LAS,Y,SAN,DOS,DA".IndexOf(strcad) >= 0 Then
                ExisteData = True
            End If

        Catch ex As Exception
            ExisteData = False
        End Try

        Return ExisteData
    End Function

#End Region

#Region "Gestion Diccionario Nombres Padres"

    ''' <summary>
    ''' Tratamiento de los nombres de los padres incluidos en el DI para su inclusión
    ''' y gestión en el diccionario de Nombres propios.
    ''' </summary>
    Private Function GestionarNombrePadre(ByRef coleccion As ObservableCollection(Of TerminoCorreccionesDic), ByVal nombreFinal As String,
                                          ByVal nombreInicial As String) As Boolean
        ' Single-reading variant of GestionarNombrePropio that writes to the same NombresPropios
        ' dictionary, so the parents' names and the holder's name share terms and corrections.
        Dim ActualizacionDiccionario As Boolean = False

        Dim CreadoNuevoTermino As Boolean = False
        Dim DebeConfirmarTermino As Boolean = False
        Dim DebeConfirmarCorreccion1 As Boolean = False

        'Buscamos si existe el termino
        If Not NombresPropios.ExisteClave(nombreFinal) Then
            'El termino buscado no existe
            If OpcionesDiccionarios.Default.ConfirmarAgregarTerminos Then
                'Esta seleccionada la opcion de preguntar antes de aniadir los terminos
                DebeConfirmarTermino = True

            Else
                'Si no hay que preguntar si hay que aniadir o no, actualizamos el diccionario
                NombresPropios.CrearNuevaClave(nombreFinal)
                CreadoNuevoTermino = True
                ActualizacionDiccionario = True
            End If
        End If

        'Buscamos si existe la correccion nombreInicial
        If Not String.IsNullOrEmpty(nombreInicial) AndAlso nombreInicial <> nombreFinal Then
            If Not NombresPropios.ExisteClave(nombreInicial) Then
                'Comprobamos si he tenido que preguntar por el termino, o si acabo de crearle
                If (DebeConfirmarTermino OrElse CreadoNuevoTermino OrElse
                        Not NombresPropios.ExisteCorreccion(nombreFinal, nombreInicial)) Then
                    If OpcionesDiccionarios.Default.ConfirmarAgregarCorrecciones Then
                        'Si esta activado el check de confirmar antes de crear, preguntamos
                        DebeConfirmarCorreccion1 = True
                    Else
                        If Not NombresPropios.ExisteClave(nombreFinal) Then
                            NombresPropios.CrearNuevaClave(nombreFinal)
                            CreadoNuevoTermino = True
                            DebeConfirmarTermino = False
                        End If

                        'EL termino ya existe o lo he creado, añado la correccion
                        NombresPropios.AnadirNuevaCorreccion(nombreFinal, nombreInicial)
                        ActualizacionDiccionario = True
                    End If
                End If
            End If
        End If

        'Si he estado preguntando antes de aniadir, guardo los terminos y correcciones para que el usuario decida
        If (OpcionesDiccionarios.Default.ConfirmarAgregarTerminos OrElse
            OpcionesDiccionarios.Default.ConfirmarAgregarCorrecciones) Then
            If DebeConfirmarTermino AndAlso Not DebeConfirmarCorreccion1 Then
                coleccion.Add(New TerminoCorreccionesDic(GetPropertyName(Of IDiccionarioGenerico)(Function() NombresPropios), nombreFinal))

            ElseIf DebeConfirmarCorreccion1 Then

                coleccion.Add(New TerminoCorreccionesDic(GetPropertyName(Of IDiccionarioGenerico)(Function() NombresPropios), nombreFinal, nombreInicial))

            End If
        End If

        If ActualizacionDiccionario Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Separa por espacios los nombres de los padres, el final y el inicial, y gestiona
    ''' cada palabra con su correccion correspondiente cuando ambos tienen el mismo numero de palabras.
    ''' </summary>
    Private Sub GestionarDiccionarioNombresPadres(ByRef coleccion As ObservableCollection(Of TerminoCorreccionesDic))
        Dim NombresPadres, NombresPadresIni As String
        Dim ExistenCambiosEnDiccionarios As Boolean
        Dim ArrayNombresPadres, ArrayNombresPadresIni As String()

        ' Both the edited value and the originally read value are required; without an original
        ' there is nothing to pair the words with.
        If String.IsNullOrEmpty(DocumentoActual.NombrePadres) OrElse
            String.IsNullOrEmpty(CopiaInicialDocumento.NombrePadres) Then

            Return
        End If

        If OpcionesDiccionarios.Default.NoUsarDiccionarios Then
            Return
        End If

        'Estos valores indican si existen cambios en los diccionarios
        ExistenCambiosEnDiccionarios = False

        'Prepara las busquedas
        Dim cadFinal, cadIni1 As String
        cadFinal = String.Empty
        cadIni1 = String.Empty

        'Prepara las nombres propios que se van a procesar (busca los diccionarios)
        NombresPadres = DocumentoActual.NombrePadres.Replace("/", " / ")
        NombresPadres = QuitarEspaciosEnBlancoDuplicados(NombresPadres)
        ArrayNombresPadres = NombresPadres.Trim().Split(New String() {" "}, StringSplitOptions.RemoveEmptyEntries)
        NombresPadresIni = CopiaInicialDocumento.NombrePadres.Replace("/", " / ")
        NombresPadresIni = QuitarEspaciosEnBlancoDuplicados(NombresPadresIni)
        ArrayNombresPadresIni = NombresPadresIni.Trim().Split(New String() {" "}, StringSplitOptions.RemoveEmptyEntries)

        ' Words are paired by position only when both sides have the same word count. A word
        ' gained or lost in the reading disables the whole comparison instead of pairing the wrong
        ' words.
        If ArrayNombresPadres.Length = ArrayNombresPadresIni.Length Then
            For c As Integer = 0 To ArrayNombresPadres.GetUpperBound(0)
                cadFinal = ArrayNombresPadres(c).Trim()
                cadIni1 = ArrayNombresPadresIni(c).Trim()

                'Realizamos las actividades de busqueda para cada nombre propio separado. Filtramos para no traer 
                'palabras menores de 3 caracteres, como los articulos
                If Not String.IsNullOrEmpty(cadFinal) Then
                    If (cadFinal.Length >= 3) AndAlso Not EsArticulo(cadFinal) Then
                        If GestionarNombrePadre(coleccion, cadFinal, cadIni1) Then
                            ExistenCambiosEnDiccionarios = True
                        End If
                    End If
                End If
            Next
        End If

        If ExistenCambiosEnDiccionarios Then
            'Guardamos los cambios efectuados en los diccionarios
            NombresPropios.Guardar()
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Elimina los espacios en blanco al comienzo y final de palabras separadas por guiones,
    ''' pero permite mantener los guiones en el mismo lugar
    ''' </summary>
    Private Sub QuitarEspaciosAntesYDespuesGuion(ByRef cadena As String)
        ' Trims each hyphen-separated part, so "RUIZ - PEREZ" becomes "RUIZ-PEREZ". Empty parts
        ' are dropped, so "A--B" becomes "A-B" and a leading or trailing hyphen disappears. The
        ' string is changed in place through ByRef; text without a hyphen is left untouched,
        ' including its outer spaces.
        If (cadena.Contains("-")) Then
            Dim arrPalabras As String() = cadena.Split(New String() {"-"}, StringSplitOptions.RemoveEmptyEntries)
            Dim salidaTerminada As String = String.Empty

            salidaTerminada += arrPalabras(0).Trim()

            For i As Integer = 1 To arrPalabras.GetUpperBound(0)
                salidaTerminada += "-" + arrPalabras(i).Trim()
            Next

            cadena = salidaTerminada
        End If
    End Sub

#Region "Gestion Diccionario Lugar de Nacimiento Propio"


    ''' <returns>True, significa que hubo cambios en los diccionarios y hay que actualizar el fichero.
    ''' False, no hubo cambios y no se requiere la actualizacion en disco.</returns>
    Private Function GestionarLocalidad(ByRef coleccion As ObservableCollection(Of TerminoCorreccionesDic),
                                        ByVal localidadFinal As String, ByVal localidadInicial As String) As Boolean
        ' Same term-and-correction decision as the name handlers, applied to the Localidades
        ' dictionary with a single reading. Both strings are hyphen-normalised first, so "SAN -
        ' SEBASTIAN" and "SAN-SEBASTIAN" are looked up as the same key.
        Dim ActualizacionDiccionario As Boolean = False

        Dim CreadoNuevoTermino As Boolean = False
        Dim DebeConfirmarTermino As Boolean = False
        Dim DebeConfirmarCorreccion1 As Boolean = False

        'Eliminamos los espacios correspondientes al guion en en caso de existir
        QuitarEspaciosAntesYDespuesGuion(localidadFinal)
        QuitarEspaciosAntesYDespuesGuion(localidadInicial)

        'Buscamos si existe el termino
        If Not Localidades.ExisteClave(localidadFinal) Then
            'El termino buscado no existe
            If OpcionesDiccionarios.Default.ConfirmarAgregarTerminos Then
                'Esta seleccionada la opcion de preguntar antes de aniadir los terminos.
                DebeConfirmarTermino = True

            Else
                'Si no hay que preguntar si hay que aniadir o no, actualizamos el diccionario
                Localidades.CrearNuevaClave(localidadFinal)
                CreadoNuevoTermino = True
                ActualizacionDiccionario = True
            End If
        End If

        'Buscamos si existe la correccion
        If Not String.IsNullOrEmpty(localidadInicial) AndAlso localidadInicial <> localidadFinal Then
            If Not Localidades.ExisteClave(localidadInicial) Then
                'Comprobamos si he tenido que preguntar por el termino, o si acabo de crearle
                If (DebeConfirmarTermino OrElse CreadoNuevoTermino OrElse
                        Not Localidades.ExisteCorreccion(localidadFinal, localidadInicial)) Then
                    If OpcionesDiccionarios.Default.ConfirmarAgregarCorrecciones Then
                        'Si esta activado el check de confirmar antes de crear, preguntamos
                        DebeConfirmarCorreccion1 = True
                    Else
                        If Not Localidades.ExisteClave(localidadFinal) Then
                            Localidades.CrearNuevaClave(localidadFinal)
                            CreadoNuevoTermino = True
                            DebeConfirmarTermino = False
                        End If

                        'EL termino ya existe o lo he creado, aniado la correccion
                        Localidades.AnadirNuevaCorreccion(localidadFinal, localidadInicial)
                        ActualizacionDiccionario = True
                    End If
                End If
            End If
        End If

        'Si he estado preguntando antes de aniadir, guardo los terminos y correcciones para que el usuario decida
        If (OpcionesDiccionarios.Default.ConfirmarAgregarTerminos OrElse
            OpcionesDiccionarios.Default.ConfirmarAgregarCorrecciones) Then
            If DebeConfirmarTermino AndAlso Not DebeConfirmarCorreccion1 Then
                coleccion.Add(New TerminoCorreccionesDic(GetPropertyName(Of IDiccionarioGenerico)(Function() Localidades), localidadFinal))

            ElseIf DebeConfirmarCorreccion1 Then

                coleccion.Add(New TerminoCorreccionesDic(GetPropertyName(Of IDiccionarioGenerico)(Function() Localidades), localidadFinal, localidadInicial))

            End If
        End If

        If ActualizacionDiccionario Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Gestiona cada uno de los lados separados por vbCrLf.
    ''' 
    ''' Asume que los lados comparados expresan conceptos similares, por ejemplo cada fila una
    ''' serie de componentes de la direccion, o dos provincias, o una provincia y un municipio.
    ''' Si las dos filas tienen distinto número de componentes no se procesa nada.
    ''' </summary>
    Private Function GestionarLocalidadesSeparadasvbCrLf(ByRef coleccion As ObservableCollection(Of TerminoCorreccionesDic),
                                             ByVal localidadFinal As String, ByVal localidadInicial As String) As Boolean
        ' CR LF pairs are turned into CR first so mixed line endings split the same way. Only
        ' one-line or two-line values are handled; a value with three or more lines is ignored. A
        ' final value made of a town line and a province line is paired line by line with an
        ' original that also has two lines.
        Dim ActualizacionDiccionario As Boolean = False
        Dim nuevoFinal, nuevoInicial As String
        Dim arrFinal, arrInicial As String()

        nuevoFinal = localidadFinal.Replace(vbCrLf, vbCr)
        nuevoInicial = localidadInicial.Replace(vbCrLf, vbCr)

        arrFinal = Split(nuevoFinal, vbCr)
        arrInicial = Split(nuevoInicial, vbCr)

        ' With no original reading, each final line is handled as a term only, with no correction.
        If String.IsNullOrEmpty(localidadInicial) Then
            If arrFinal.Count = 2 Then
                If GestionarLocalidad(coleccion, arrFinal(0).Trim(), String.Empty) Then
                    ActualizacionDiccionario = True
                End If

                If GestionarLocalidad(coleccion, arrFinal(1).Trim(), String.Empty) Then
                    ActualizacionDiccionario = True
                End If

            ElseIf arrFinal.Count = 1 Then
                If GestionarLocalidad(coleccion, arrFinal(0).Trim(), String.Empty) Then
                    ActualizacionDiccionario = True
                End If
            End If
        Else
            ' With an original reading, the line counts must match. A two-line final value against
            ' a one-line original is skipped entirely.
            If arrFinal.Count = arrInicial.Count Then
                If arrFinal.Count = 2 Then
                    If GestionarLocalidad(coleccion, arrFinal(0).Trim(), arrInicial(0).Trim()) Then
                        ActualizacionDiccionario = True
                    End If

                    If GestionarLocalidad(coleccion, arrFinal(1).Trim(), arrInicial(1).Trim()) Then
                        ActualizacionDiccionario = True
                    End If

                ElseIf arrFinal.Count = 1 Then
                    If GestionarLocalidad(coleccion, arrFinal(0).Trim(), arrInicial(0).Trim()) Then
                        ActualizacionDiccionario = True
                    End If
                End If
            End If
        End If

        If ActualizacionDiccionario Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <returns>True, significa que hubo cambios en los diccionarios y hay que actualizar el fichero.
    ''' False, no hubo cambios y no se requiere la actualizacion en disco.</returns>
    Private Function GestionarGranCiudad(ByRef coleccion As ObservableCollection(Of TerminoCorreccionesDic),
                                         ByVal ciudadFinal As String, ByVal ciudadInicial As String) As Boolean
        ' Same decision flow as GestionarLocalidad, but on the GrandesCiudades dictionary, which
        ' is used when the birth-province combo lists countries.
        Dim ActualizacionDiccionario As Boolean = False

        Dim CreadoNuevoTermino As Boolean = False
        Dim DebeConfirmarTermino As Boolean = False
        Dim DebeConfirmarCorreccion1 As Boolean = False

        'Eliminamos los espacios correspondientes al guion en en caso de existir
        QuitarEspaciosAntesYDespuesGuion(ciudadFinal)
        QuitarEspaciosAntesYDespuesGuion(ciudadInicial)

        'Buscamos si existe el termino
        If Not GrandesCiudades.ExisteClave(ciudadFinal) Then
            'El termino buscado no existe
            If OpcionesDiccionarios.Default.ConfirmarAgregarTerminos Then
                'Esta seleccionada la opcion de preguntar antes de aniadir los terminos.
                DebeConfirmarTermino = True

            Else
                'Si no hay que preguntar si hay que aniadir o no, actualizamos el diccionario
                GrandesCiudades.CrearNuevaClave(ciudadFinal)
                CreadoNuevoTermino = True
                ActualizacionDiccionario = True
            End If
        End If

        'Buscamos si existe la correccion
        If Not String.IsNullOrEmpty(ciudadInicial) AndAlso ciudadInicial <> ciudadFinal Then
            If Not GrandesCiudades.ExisteClave(ciudadInicial) Then
                'Comprobamos si he tenido que preguntar por el termino, o si acabo de crearle
                If (DebeConfirmarTermino OrElse CreadoNuevoTermino OrElse
                        Not GrandesCiudades.ExisteCorreccion(ciudadFinal, ciudadInicial)) Then
                    If OpcionesDiccionarios.Default.ConfirmarAgregarCorrecciones Then
                        'Si esta activado el check de confirmar antes de crear, preguntamos
                        DebeConfirmarCorreccion1 = True
                    Else
                        If Not GrandesCiudades.ExisteClave(ciudadFinal) Then
                            GrandesCiudades.CrearNuevaClave(ciudadFinal)
                            CreadoNuevoTermino = True
                            DebeConfirmarTermino = False
                        End If

                        'EL termino ya existe o lo he creado, aniado la correccion
                        GrandesCiudades.AnadirNuevaCorreccion(ciudadFinal, ciudadInicial)
                        ActualizacionDiccionario = True
                    End If
                End If
            End If
        End If

        'Si he estado preguntando antes de aniadir, guardo los terminos y correcciones para que el usuario decida
        If (OpcionesDiccionarios.Default.ConfirmarAgregarTerminos OrElse
            OpcionesDiccionarios.Default.ConfirmarAgregarCorrecciones) Then
            If DebeConfirmarTermino AndAlso Not DebeConfirmarCorreccion1 Then
                coleccion.Add(New TerminoCorreccionesDic(GetPropertyName(Of IDiccionarioGenerico)(Function() GrandesCiudades), ciudadFinal))

            ElseIf DebeConfirmarCorreccion1 Then

                coleccion.Add(New TerminoCorreccionesDic(GetPropertyName(Of IDiccionarioGenerico)(Function() GrandesCiudades), ciudadFinal, ciudadInicial))

            End If
        End If

        If ActualizacionDiccionario Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Gestiona cada uno de los lados separados por vbCrLf.
    ''' 
    ''' Asume que los lados comparados expresan conceptos similares, por ejemplo cada fila una
    ''' serie de componentes de la direccion, o dos provincias, o una provincia y un municipio.
    ''' Si las dos filas tienen distinto número de componentes no se procesa nada.
    ''' </summary>
    Private Function GestionarGrandesCiudadesSeparadasvbCrLf(ByRef coleccion As ObservableCollection(Of TerminoCorreccionesDic),
                                             ByVal ciudadFinal As String, ByVal ciudadInicial As String) As Boolean
        ' Same line pairing as GestionarLocalidadesSeparadasvbCrLf, with each line handed to
        ' GestionarGranCiudad instead.
        Dim ActualizacionDiccionario As Boolean = False
        Dim nuevoFinal, nuevoInicial As String
        Dim arrFinal, arrInicial As String()

        nuevoFinal = ciudadFinal.Replace(vbCrLf, vbCr)
        nuevoInicial = ciudadInicial.Replace(vbCrLf, vbCr)

        arrFinal = Split(nuevoFinal, vbCr)
        arrInicial = Split(nuevoInicial, vbCr)

        If String.IsNullOrEmpty(ciudadInicial) Then
            If arrFinal.Count = 2 Then
                If GestionarGranCiudad(coleccion, arrFinal(0).Trim(), String.Empty) Then
                    ActualizacionDiccionario = True
                End If

                If GestionarGranCiudad(coleccion, arrFinal(1).Trim(), String.Empty) Then
                    ActualizacionDiccionario = True
                End If

            ElseIf arrFinal.Count = 1 Then
                If GestionarGranCiudad(coleccion, arrFinal(0).Trim(), String.Empty) Then
                    ActualizacionDiccionario = True
                End If
            End If
        Else
            If arrFinal.Count = arrInicial.Count Then
                If arrFinal.Count = 2 Then
                    If GestionarGranCiudad(coleccion, arrFinal(0).Trim(), arrInicial(0).Trim()) Then
                        ActualizacionDiccionario = True
                    End If

                    If GestionarGranCiudad(coleccion, arrFinal(1).Trim(), arrInicial(1).Trim()) Then
                        ActualizacionDiccionario = True
                    End If

                ElseIf arrFinal.Count = 1 Then
                    If GestionarGranCiudad(coleccion, arrFinal(0).Trim(), arrInicial(0).Trim()) Then
                        ActualizacionDiccionario = True
                    End If
                End If
            End If
        End If

        If ActualizacionDiccionario Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Only DNI and passport documents feed birth places into the dictionaries. Values are
    ''' upper-cased with the invariant culture and space-normalised before comparison, so case
    ''' differences never produce a correction. In country mode they go to GrandesCiudades,
    ''' otherwise to Localidades, and each dictionary is saved only when its handler changed it.
    ''' </summary>
    Private Sub GestionarDiccionarioLugarDeNacimiento(ByRef coleccion As ObservableCollection(Of TerminoCorreccionesDic))
        Dim LugarNacFinal, LugarNacIni As String
        Dim CorreccionLocalidadDic, CorreccionProvinciaDic As Boolean

        If String.IsNullOrEmpty(DocumentoActual.LugarNacimiento) Then
            Return
        End If

        If OpcionesDiccionarios.Default.NoUsarDiccionarios Then
            Return
        End If

        If DocumentoActual.TipoDeDocumento = ntnTipoDocumento.DocumentoNacionalIdentidad OrElse
            DocumentoActual.TipoDeDocumento = ntnTipoDocumento.Pasaporte Then

            CorreccionLocalidadDic = False
            CorreccionProvinciaDic = False

            'Prepara las localidades que se van a procesar (busca los diccionarios)
            LugarNacFinal = DocumentoActual.LugarNacimiento.ToUpperInvariant().Trim()
            LugarNacIni = If(CopiaInicialDocumento.LugarNacimiento Is Nothing, String.Empty, CopiaInicialDocumento.LugarNacimiento.ToUpperInvariant().Trim())

            LugarNacFinal = QuitarEspaciosEnBlancoDuplicados(LugarNacFinal)
            LugarNacIni = QuitarEspaciosEnBlancoDuplicados(LugarNacIni)

            If _ModoPaisEnProvinciaNacimiento Then
                If GestionarGrandesCiudadesSeparadasvbCrLf(coleccion, LugarNacFinal, LugarNacIni) Then
                    CorreccionProvinciaDic = True
                End If
            Else
                If GestionarLocalidadesSeparadasvbCrLf(coleccion, LugarNacFinal, LugarNacIni) Then
                    CorreccionLocalidadDic = True
                End If
            End If
            If CorreccionProvinciaDic Then
                'Guardamos los cambios efectuados en los diccionarios
                GrandesCiudades.Guardar()
            End If

            If CorreccionLocalidadDic Then
                'Guardamos los cambios efectuados en los diccionarios
                Localidades.Guardar()
            End If
        End If
    End Sub
#End Region

#Region "Gestion Diccionario Lugar de Domicilio"
    ''' <summary>
    ''' The home locality always goes to Localidades, whatever the document type or combo mode, with
    ''' the same upper-casing and line pairing as the birth place.
    ''' </summary>
    Private Sub GestionarDiccionarioLugarDeDomicilio(ByRef coleccion As ObservableCollection(Of TerminoCorreccionesDic))
        Dim LocFinal, LocIni As String
        Dim CorreccionDic As Boolean

        If String.IsNullOrEmpty(DocumentoActual.Localidad) Then
            Return
        End If

        If OpcionesDiccionarios.Default.NoUsarDiccionarios Then
            Return
        End If

        'Inicializa valores
        CorreccionDic = False

        'Prepara las direcciones que se van a procesar (busca los diccionarios)
        LocFinal = DocumentoActual.Localidad.ToUpperInvariant().Trim()
        LocIni = If(CopiaInicialDocumento.Localidad Is Nothing, String.Empty, CopiaInicialDocumento.Localidad.ToUpperInvariant().Trim())

        LocFinal = QuitarEspaciosEnBlancoDuplicados(LocFinal)
        LocIni = QuitarEspaciosEnBlancoDuplicados(LocIni)

        If GestionarLocalidadesSeparadasvbCrLf(coleccion, LocFinal, LocIni) Then
            CorreccionDic = True
        End If

        If CorreccionDic Then
            'Guardamos los cambios efectuados en los diccionarios
            Localidades.Guardar()
        End If
    End Sub
#End Region

#Region "Gestion Diccionario Apellidos"

    ''' <summary>
    ''' Returns the name of the member a lambda reads, so Function() Apellidos gives "Apellidos";
    ''' queued items use this name to identify their dictionary. The lambda body must be a plain
    ''' member access, otherwise DirectCast throws InvalidCastException.
    ''' </summary>
    Private Function GetPropertyName(Of T)(expression As Expressions.Expression(Of Func(Of T))) As String
        Dim lambda As Expressions.LambdaExpression = DirectCast(expression, Expressions.LambdaExpression)

        Dim memberExpression As Expressions.MemberExpression
        memberExpression = DirectCast(lambda.Body, Expressions.MemberExpression)

        Return memberExpression.Member.Name
    End Function

    Private Sub GestionarDiccionarioApellidos(ByRef colec As ObservableCollection(Of TerminoCorreccionesDic))
        GestionarDiccionarioPrimerApellido(colec)
        GestionarDiccionarioSegundoApellido(colec)
    End Sub

    'Maneja todo lo relacionado con el Diccionario de Apellidos
    Private Sub GestionarDiccionarioPrimerApellido(ByRef coleccion As ObservableCollection(Of TerminoCorreccionesDic))
        If String.IsNullOrEmpty(DocumentoActual.NombreApellidoPrimero) Then
            Return
        End If

        If OpcionesDiccionarios.Default.NoUsarDiccionarios Then
            Return
        End If

        ' Unlike names, surnames are not split into words: the whole value is one term after
        ' hyphen and space normalisation, so "GARCIA - LOPEZ" is looked up as "GARCIA-LOPEZ".
        Dim ApellidoFinal, Apell1, Apell1Bis As String
        ApellidoFinal = DocumentoActual.NombreApellidoPrimero
        Apell1 = If(CopiaInicialDocumento.NombreApellidoPrimero Is Nothing, String.Empty, CopiaInicialDocumento.NombreApellidoPrimero.Trim())
        Apell1Bis = If(CopiaInicialDocumento.NombreApellidoPrimeroBis Is Nothing, String.Empty, CopiaInicialDocumento.NombreApellidoPrimeroBis.Trim())

        QuitarEspaciosAntesYDespuesGuion(ApellidoFinal)
        QuitarEspaciosAntesYDespuesGuion(Apell1)
        QuitarEspaciosAntesYDespuesGuion(Apell1Bis)

        ApellidoFinal = QuitarEspaciosEnBlancoDuplicados(ApellidoFinal)
        Apell1 = QuitarEspaciosEnBlancoDuplicados(Apell1)
        Apell1Bis = QuitarEspaciosEnBlancoDuplicados(Apell1Bis)

        Dim ActualizacionDiccionario As Boolean = False
        Dim CreadoNuevoTermino As Boolean = False
        Dim DebeConfirmarTermino As Boolean = False
        Dim DebeConfirmarCorreccion1 As Boolean = False
        Dim DebeConfirmarCorreccion2 As Boolean = False

        'Buscamos si existe el termino
        If Not Apellidos.ExisteClave(ApellidoFinal) Then
            'El termino buscado no existe
            If OpcionesDiccionarios.Default.ConfirmarAgregarTerminos Then
                DebeConfirmarTermino = True

            Else

                Apellidos.CrearNuevaClave(ApellidoFinal)
                CreadoNuevoTermino = True
                ActualizacionDiccionario = True
            End If
        End If

        ' The first reading becomes a correction only when it is not empty, differs from the final
        ' surname and is not itself a known surname.
        If Not String.IsNullOrEmpty(Apell1) AndAlso Apell1 <> ApellidoFinal Then
            If Not Apellidos.ExisteClave(Apell1) Then
                'Comprobamos si he tenido que preguntar por el termino, o si acabo de crearle
                If DebeConfirmarTermino OrElse CreadoNuevoTermino OrElse
                    Not Apellidos.ExisteCorreccion(ApellidoFinal, Apell1) Then
                    If OpcionesDiccionarios.Default.ConfirmarAgregarCorrecciones Then
                        DebeConfirmarCorreccion1 = True

                    Else

                        If Not Apellidos.ExisteClave(ApellidoFinal) Then
                            Apellidos.CrearNuevaClave(ApellidoFinal)
                            CreadoNuevoTermino = True
                            DebeConfirmarTermino = False
                        End If

                        Apellidos.AnadirNuevaCorreccion(ApellidoFinal, Apell1)
                        ActualizacionDiccionario = True
                    End If
                End If
            End If
        End If


        ' The second-face reading is also skipped when it equals the first reading, so an
        ' identical misreading on both faces produces a single correction.
        If Not String.IsNullOrEmpty(Apell1Bis) AndAlso Apell1Bis <> ApellidoFinal AndAlso Apell1Bis <> Apell1 Then
            If Not Apellidos.ExisteClave(Apell1Bis) Then
                If DebeConfirmarTermino OrElse CreadoNuevoTermino OrElse
                    Not Apellidos.ExisteCorreccion(ApellidoFinal, Apell1Bis) Then
                    If OpcionesDiccionarios.Default.ConfirmarAgregarCorrecciones Then
                        DebeConfirmarCorreccion2 = True

                    Else

                        If Not Apellidos.ExisteClave(ApellidoFinal) Then
                            Apellidos.CrearNuevaClave(ApellidoFinal)
                            CreadoNuevoTermino = True
                            DebeConfirmarTermino = False
                        End If

                        Apellidos.AnadirNuevaCorreccion(ApellidoFinal, Apell1Bis)
                        ActualizacionDiccionario = True
                    End If
                End If
            End If
        End If

        'Gestionamos los terminos y las correcciones para el posterior control del usuario
        If OpcionesDiccionarios.Default.ConfirmarAgregarTerminos OrElse OpcionesDiccionarios.Default.ConfirmarAgregarCorrecciones Then
            ' One queued entry per surname: the term alone, the term with one reading, or the term
            ' with both readings, in the same pattern as GestionarNombrePropio.
            If DebeConfirmarTermino AndAlso Not DebeConfirmarCorreccion1 AndAlso Not DebeConfirmarCorreccion2 Then
                coleccion.Add(New TerminoCorreccionesDic(GetPropertyName(Of IDiccionarioGenerico)(Function() Apellidos), ApellidoFinal))
            ElseIf DebeConfirmarCorreccion1 AndAlso Not DebeConfirmarCorreccion2 Then
                coleccion.Add(New TerminoCorreccionesDic(GetPropertyName(Of IDiccionarioGenerico)(Function() Apellidos), ApellidoFinal, Apell1))
            ElseIf DebeConfirmarCorreccion1 Then
                If DebeConfirmarCorreccion2 Then
                    coleccion.Add(New TerminoCorreccionesDic(GetPropertyName(Of IDiccionarioGenerico)(Function() Apellidos), ApellidoFinal, Apell1, Apell1Bis))
                End If
            ElseIf DebeConfirmarCorreccion2 Then
                coleccion.Add(New TerminoCorreccionesDic(GetPropertyName(Of IDiccionarioGenerico)(Function() Apellidos), ApellidoFinal, Apell1Bis))
            End If
        End If

        ' Each surname handler saves on its own, so the first and second surnames can each trigger
        ' a save of the same Apellidos dictionary.
        If ActualizacionDiccionario Then
            'Guardamos los cambios efectuados en los diccionarios
            Apellidos.Guardar()
        End If

    End Sub

    ''' <summary>
    ''' Same procedure as the first surname, applied to the second surname and its second-face
    ''' reading, and sharing the Apellidos dictionary.
    ''' </summary>
    Private Sub GestionarDiccionarioSegundoApellido(ByRef coleccion As ObservableCollection(Of TerminoCorreccionesDic))
        If String.IsNullOrEmpty(DocumentoActual.NombreApellidoSegundo) Then
            Return
        End If

        If OpcionesDiccionarios.Default.NoUsarDiccionarios Then
            Return
        End If

        Dim ApellidoFinal, Apell2, Apell2Bis As String
        ApellidoFinal = DocumentoActual.NombreApellidoSegundo
        Apell2 = If(CopiaInicialDocumento.NombreApellidoSegundo Is Nothing, String.Empty, CopiaInicialDocumento.NombreApellidoSegundo.Trim())
        Apell2Bis = If(CopiaInicialDocumento.NombreApellidoSegundoBis Is Nothing, String.Empty, CopiaInicialDocumento.NombreApellidoSegundoBis.Trim())

        QuitarEspaciosAntesYDespuesGuion(ApellidoFinal)
        QuitarEspaciosAntesYDespuesGuion(Apell2)
        QuitarEspaciosAntesYDespuesGuion(Apell2Bis)

        ApellidoFinal = QuitarEspaciosEnBlancoDuplicados(ApellidoFinal)
        Apell2 = QuitarEspaciosEnBlancoDuplicados(Apell2)
        Apell2Bis = QuitarEspaciosEnBlancoDuplicados(Apell2Bis)

        Dim ActualizacionDiccionario As Boolean = False
        Dim CreadoNuevoTermino As Boolean = False
        Dim DebeConfirmarTermino As Boolean = False
        Dim DebeConfirmarCorreccion1 As Boolean = False
        Dim DebeConfirmarCorreccion2 As Boolean = False

        'Buscamos si existe el termino
        If Not Apellidos.ExisteClave(ApellidoFinal) Then
            'El termino buscado no existe
            If OpcionesDiccionarios.Default.ConfirmarAgregarTerminos Then
                'Esta seleccionada la opcion de preguntar antes de aniadir los terminos
                DebeConfirmarTermino = True

            Else

                Apellidos.CrearNuevaClave(ApellidoFinal)
                CreadoNuevoTermino = True
                ActualizacionDiccionario = True
            End If
        End If

        If Not String.IsNullOrEmpty(Apell2) AndAlso Apell2 <> ApellidoFinal Then
            If Not Apellidos.ExisteClave(Apell2) Then
                'Comprobamos si he tenido que preguntar por el termino o se ha creado incidentalmente
                If (DebeConfirmarTermino OrElse CreadoNuevoTermino OrElse
                    Not Apellidos.ExisteCorreccion(ApellidoFinal, Apell2)) Then
                    If OpcionesDiccionarios.Default.ConfirmarAgregarCorrecciones Then
                        'Si esta activado el check de confirmar antes de crear, preguntamos
                        DebeConfirmarCorreccion1 = True

                    Else

                        If Not Apellidos.ExisteClave(ApellidoFinal) Then
                            Apellidos.CrearNuevaClave(ApellidoFinal)
                            CreadoNuevoTermino = True
                            DebeConfirmarTermino = False
                        End If

                        Apellidos.AnadirNuevaCorreccion(ApellidoFinal, Apell2)
                        ActualizacionDiccionario = True
                    End If
                End If
            End If
        End If

        If Not String.IsNullOrEmpty(Apell2Bis) AndAlso Apell2Bis <> ApellidoFinal AndAlso Apell2Bis <> Apell2 Then
            If Not Apellidos.ExisteClave(Apell2Bis) Then
                If DebeConfirmarTermino OrElse CreadoNuevoTermino OrElse
                    Not Apellidos.ExisteCorreccion(ApellidoFinal, Apell2Bis) Then
                    If OpcionesDiccionarios.Default.ConfirmarAgregarCorrecciones Then
                        DebeConfirmarCorreccion2 = True

                    Else

                        If Not Apellidos.ExisteClave(ApellidoFinal) Then
                            'El termino buscado no existe, ni se esta preguntando por el, lo creamos
                            Apellidos.CrearNuevaClave(ApellidoFinal)
                            CreadoNuevoTermino = True
                            DebeConfirmarTermino = False
                        End If

                        Apellidos.AnadirNuevaCorreccion(ApellidoFinal, Apell2Bis)
                        ActualizacionDiccionario = True
                    End If
                End If
            End If
        End If

        'Gestionamos los terminos y las correcciones para el posterior control del usuario
        If OpcionesDiccionarios.Default.ConfirmarAgregarTerminos OrElse OpcionesDiccionarios.Default.ConfirmarAgregarCorrecciones Then
            If DebeConfirmarTermino AndAlso Not DebeConfirmarCorreccion1 AndAlso Not DebeConfirmarCorreccion2 Then
                coleccion.Add(New TerminoCorreccionesDic(GetPropertyName(Of IDiccionarioGenerico)(Function() Apellidos), ApellidoFinal))

            ElseIf DebeConfirmarCorreccion1 AndAlso Not DebeConfirmarCorreccion2 Then
                coleccion.Add(New TerminoCorreccionesDic(GetPropertyName(Of IDiccionarioGenerico)(Function() Apellidos), ApellidoFinal, Apell2))

            ElseIf DebeConfirmarCorreccion1 Then
                If DebeConfirmarCorreccion2 Then
                    coleccion.Add(New TerminoCorreccionesDic(GetPropertyName(Of IDiccionarioGenerico)(Function() Apellidos), ApellidoFinal, Apell2, Apell2Bis))
                End If
            ElseIf DebeConfirmarCorreccion2 Then
                coleccion.Add(New TerminoCorreccionesDic(GetPropertyName(Of IDiccionarioGenerico)(Function() Apellidos), ApellidoFinal, Apell2Bis))
            End If
        End If

        'Guardamos los cambios efectuados en los diccionarios
        If ActualizacionDiccionario Then
            Apellidos.Guardar()
        End If

    End Sub

#End Region

#Region "Gestion Diccionario Provincias"
    Private Sub GestionarDiccionarioProvincias(ByRef colec As ObservableCollection(Of TerminoCorreccionesDic))
        GestDicProvinciaNacimiento(colec)
        GestDicProvinciaResidencia(colec)
    End Sub

    ''' <summary>
    ''' Dispatches on the combo mode. The standard path handles the province list, including
    ''' countries found there; the other path is taken when the combo currently lists countries.
    ''' </summary>
    Private Sub GestDicProvinciaNacimiento(ByRef coleccion As ObservableCollection(Of TerminoCorreccionesDic))

        If String.IsNullOrEmpty(DocumentoActual.ProvinciaNacimiento) Then
            Return
        End If

        If OpcionesDiccionarios.Default.NoUsarDiccionarios Then
            Return
        End If

        If Not _ModoPaisEnProvinciaNacimiento Then
            GestDicProvinciaNacimientoStandar(coleccion)
        Else
            GestDicProvinciaNacimientoComoPais(coleccion)
        End If
    End Sub

    Private Sub GestDicProvinciaNacimientoComoPais(ByRef coleccion As ObservableCollection(Of TerminoCorreccionesDic))
    End Sub

    ''' <summary>
    ''' Here ProvinciaInicial holds the edited value and ProvinciaFinal the value from the clone, so
    ''' pairs are stored as key = edited value and correction = first reading. If the edited value
    ''' is not a province key but is a country key, the pair goes to Paises; otherwise it goes to
    ''' Provincias.
    ''' </summary>
    Private Sub GestDicProvinciaNacimientoStandar(ByRef coleccion As ObservableCollection(Of TerminoCorreccionesDic))

        'Implementamos el mismo algoritmo que para el diccionario de nombres propios: buscamos el primer termino y si es correcto buscamos si hay alguna correccion

        Dim ProvinciaInicial As String = DocumentoActual.ProvinciaNacimiento.Trim()
        Dim ProvinciaFinal As String = If(CopiaInicialDocumento.ProvinciaNacimiento Is Nothing, String.Empty, CopiaInicialDocumento.ProvinciaNacimiento.Trim())
        Dim CorreccionProvinciaNacDic As Boolean = False
        Dim AnadirNuevaProvincia As Boolean = False
        Dim PreguntarCorreccion As Boolean = False

        QuitarEspaciosAntesYDespuesGuion(ProvinciaInicial)
        QuitarEspaciosAntesYDespuesGuion(ProvinciaFinal)

        ProvinciaInicial = QuitarEspaciosEnBlancoDuplicados(ProvinciaInicial)
        ProvinciaFinal = QuitarEspaciosEnBlancoDuplicados(ProvinciaFinal)

        'Buscamos la provincia inicial como provincia española o pais
        Dim ExisteProvincia As Boolean = Provincias.ExisteClave(ProvinciaInicial)
        If Not ExisteProvincia Then
            If Paises.ExisteClave(ProvinciaInicial) Then
                CorreccionProvinciaNacDic = True
            End If
        End If

        ' A country correction is written or queued only when the read value is not empty, differs
        ' from the edited one and is not yet a correction of that country. No term is ever created
        ' in Paises here.
        If CorreccionProvinciaNacDic Then
            If Not String.IsNullOrEmpty(ProvinciaFinal) AndAlso ProvinciaFinal <> ProvinciaInicial Then
                If Not Paises.ExisteCorreccion(ProvinciaInicial, ProvinciaFinal) Then
                    If OpcionesDiccionarios.Default.ConfirmarAgregarCorrecciones Then
                        'Si esta activado el check de confirmar antes de crear, preguntamos
                        PreguntarCorreccion = True
                    Else

                        Paises.AnadirNuevaCorreccion(ProvinciaInicial, ProvinciaFinal)
                        AnadirNuevaProvincia = True
                    End If
                End If
            End If

            If OpcionesDiccionarios.Default.ConfirmarAgregarCorrecciones Then
                If PreguntarCorreccion Then
                    'Gestionamos los terminos y las correcciones para el posterior control del usuario
                    coleccion.Add(New TerminoCorreccionesDic(GetPropertyName(Of IDiccionarioGenerico)(Function() Paises), ProvinciaInicial, ProvinciaFinal))

                End If
            End If

            If AnadirNuevaProvincia Then
                'Guardamos los cambios efectuados en los diccionarios
                Paises.Guardar()
            End If

        Else
            ' The read value must not already be a province key. When the edited value is not a
            ' province key either, the loop looks for a province P whose corrections include it
            ' and uses P as the key instead. If no province has it, the method exits without
            ' writing or queuing anything.
            If Not String.IsNullOrEmpty(ProvinciaFinal) AndAlso ProvinciaFinal <> ProvinciaInicial Then
                If Not Provincias.ExisteClave(ProvinciaFinal) Then
                    If Not ExisteProvincia OrElse
                        Not Provincias.ExisteCorreccion(ProvinciaInicial, ProvinciaFinal) Then
                        If Not ExisteProvincia Then
                            'El termino buscado no es una provincia, hay que ver si la provincia fue mal leida
                            Dim NuevaCorreccion As String = String.Empty
                            For Each item As String In Provincias.ObtenerListaDeClaves()
                                If Provincias.ExisteCorreccion(item, ProvinciaInicial) Then
                                    NuevaCorreccion = item
                                    Exit For
                                End If
                            Next

                            If String.IsNullOrEmpty(NuevaCorreccion) Then
                                'De ninguna de las maneras existe, no puedo aceptar esta provincia
                                Exit Sub
                            Else
                                'Cambiamos la provincia buscada por la provincia bien escrita
                                ProvinciaInicial = NuevaCorreccion
                            End If
                        End If

                        If OpcionesDiccionarios.Default.ConfirmarAgregarCorrecciones Then
                            'Si esta activado el check de confirmar antes de crear, preguntamos
                            PreguntarCorreccion = True
                        Else
                            Provincias.AnadirNuevaCorreccion(ProvinciaInicial, ProvinciaFinal)
                            AnadirNuevaProvincia = True
                        End If
                    End If
                End If
            End If

            If OpcionesDiccionarios.Default.ConfirmarAgregarCorrecciones Then
                If PreguntarCorreccion Then
                    'Gestionamos los terminos y las correcciones para el posterior control del usuario
                    coleccion.Add(New TerminoCorreccionesDic(GetPropertyName(Of IDiccionarioGenerico)(Function() Provincias), ProvinciaInicial, ProvinciaFinal))

                End If
            End If

            If AnadirNuevaProvincia Then
                'Guardamos los cambios efectuados en los diccionarios
                Provincias.Guardar()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Follows the province path of the birth-province routine without the country branch. The
    ''' edited value is the key and the original reading the correction, with the same fallback
    ''' search through existing corrections.
    ''' </summary>
    Private Sub GestDicProvinciaResidencia(ByRef coleccion As ObservableCollection(Of TerminoCorreccionesDic))
        If Not String.IsNullOrEmpty(DocumentoActual.Provincia) Then
            If OpcionesDiccionarios.Default.NoUsarDiccionarios Then
                Return
            End If

            Dim ProvinciaInicial As String = DocumentoActual.Provincia.Trim()
            Dim ProvinciaFinal As String = If(CopiaInicialDocumento.Provincia Is Nothing, String.Empty, CopiaInicialDocumento.Provincia.Trim())
            Dim AnadirNuevaProvincia As Boolean = False
            Dim PreguntarCorreccion As Boolean = False

            QuitarEspaciosAntesYDespuesGuion(ProvinciaInicial)
            QuitarEspaciosAntesYDespuesGuion(ProvinciaFinal)

            ProvinciaInicial = QuitarEspaciosEnBlancoDuplicados(ProvinciaInicial)
            ProvinciaFinal = QuitarEspaciosEnBlancoDuplicados(ProvinciaFinal)

            'Buscamos la provincia inicial
            Dim ExisteProvincia As Boolean = Provincias.ExisteClave(ProvinciaInicial)
            If Not String.IsNullOrEmpty(ProvinciaFinal) AndAlso ProvinciaFinal <> ProvinciaInicial Then
                If Not Provincias.ExisteClave(ProvinciaFinal) Then
                    If Not ExisteProvincia OrElse
                        Not Provincias.ExisteCorreccion(ProvinciaInicial, ProvinciaFinal) Then
                        If Not ExisteProvincia Then
                            'El termino buscado no es una provincia, hay que ver si la provincia fue mal leida
                            Dim NuevaCorreccion As String = String.Empty
                            For Each item As String In Provincias.ObtenerListaDeClaves()
                                If Provincias.ExisteCorreccion(item, ProvinciaInicial) Then
                                    NuevaCorreccion = item
                                    Exit For
                                End If
                            Next

                            If String.IsNullOrEmpty(NuevaCorreccion) Then
                                'De ninguna de las maneras existe, no puedo aceptar esta provincia
                                Exit Sub
                            Else
                                'Cambiamos la provincia buscada por la provincia bien escrita
                                ProvinciaInicial = NuevaCorreccion
                            End If
                        End If

                        If OpcionesDiccionarios.Default.ConfirmarAgregarCorrecciones Then
                            'Si esta activado el check de confirmar antes de crear, preguntamos
                            PreguntarCorreccion = True
                        Else

                            Provincias.AnadirNuevaCorreccion(ProvinciaInicial, ProvinciaFinal)
                            AnadirNuevaProvincia = True
                        End If
                    End If
                End If
            End If

            'Gestionamos los terminos y las correcciones para el posterior control del usuario
            If OpcionesDiccionarios.Default.ConfirmarAgregarCorrecciones Then
                If PreguntarCorreccion Then
                    coleccion.Add(New TerminoCorreccionesDic(GetPropertyName(Of IDiccionarioGenerico)(Function() Provincias), ProvinciaInicial, ProvinciaFinal))

                End If
            End If

            If AnadirNuevaProvincia Then
                'Guardamos los cambios efectuados en los diccionarios
                Provincias.Guardar()
            End If

        End If

    End Sub

#End Region

#Region "Gestion Diccionario Vias"


    ''' <summary>
    ''' Only the first space-separated word of each address is used, so "CALLE MAYOR 3" gives
    ''' "CALLE". The word from the edited address is the term and the word originally read is its
    ''' correction.
    ''' </summary>
    Private Sub GestionarDicccionarioVias(ByRef coleccion As ObservableCollection(Of TerminoCorreccionesDic))

        If Not String.IsNullOrEmpty(DocumentoActual.Domicilio) Then
            If OpcionesDiccionarios.Default.NoUsarDiccionarios Then
                Return
            End If

            Dim ViaInicial As String = DocumentoActual.Domicilio.Trim()
            Dim ViaFinal As String = If(CopiaInicialDocumento.Domicilio Is Nothing, String.Empty, CopiaInicialDocumento.Domicilio.Trim())
            Dim TerminoInicial As String = ViaInicial.Split(New Char() {" "c})(0)
            Dim TerminoFinal As String = ViaFinal.Split(New Char() {" "c})(0)

            'Implementamos el mismo algoritmo que para el diccionario de nombres propios: buscamos el primer termino y si es correcto buscamos si hay alguna correccion

            Dim ExistenCambios As Boolean = False
            Dim CreadoNuevoTermino As Boolean = False
            Dim PreguntarPorTermino As Boolean = False
            Dim PreguntarPorCorreccion As Boolean = False

            'Buscamos si existe el termino
            If Not Vias.ExisteClave(TerminoInicial) Then
                'El termino buscado no existe
                If OpcionesDiccionarios.Default.ConfirmarAgregarTerminos Then
                    'Esta seleccionada la opcion de preguntar antes de aniadir los terminos
                    PreguntarPorTermino = True
                Else
                    'Si no hay que preguntar si hay que aniadir o no, actualizamos el diccionario
                    Vias.CrearNuevaClave(TerminoInicial)
                    CreadoNuevoTermino = True
                    ExistenCambios = True
                End If
            End If

            ' A differing first word is stored or queued as a correction unless it is already a
            ' known term in Vias.
            If Not String.IsNullOrEmpty(TerminoFinal) AndAlso TerminoFinal <> TerminoInicial Then
                'Buscamos si existe la correccion
                If Not Vias.ExisteClave(TerminoFinal) Then
                    'Comprobamos si he tenido que preguntar por el termino
                    If (PreguntarPorTermino OrElse CreadoNuevoTermino OrElse
                        Not Vias.ExisteCorreccion(TerminoInicial, TerminoFinal)) Then
                        If OpcionesDiccionarios.Default.ConfirmarAgregarCorrecciones Then
                            'Si esta activado el check de confirmar antes de crear, preguntamos
                            PreguntarPorCorreccion = True

                        Else
                            If Not Vias.ExisteClave(TerminoInicial) Then
                                Vias.CrearNuevaClave(TerminoInicial)
                                CreadoNuevoTermino = True
                                PreguntarPorTermino = False
                            End If

                            'EL termino ya existe o lo he creado
                            Vias.AnadirNuevaCorreccion(TerminoInicial, TerminoFinal)
                            ExistenCambios = True
                        End If
                    End If
                End If
            End If

            'Gestionamos los terminos y las correcciones para el posterior control del usuario
            If OpcionesDiccionarios.Default.ConfirmarAgregarTerminos OrElse OpcionesDiccionarios.Default.ConfirmarAgregarCorrecciones Then
                If PreguntarPorTermino AndAlso Not PreguntarPorCorreccion Then
                    coleccion.Add(New TerminoCorreccionesDic(GetPropertyName(Of IDiccionarioGenerico)(Function() Vias), TerminoInicial))

                ElseIf PreguntarPorCorreccion Then

                    coleccion.Add(New TerminoCorreccionesDic(GetPropertyName(Of IDiccionarioGenerico)(Function() Vias), TerminoInicial, TerminoFinal))

                End If

            End If

            If ExistenCambios Then
                'Guardamos los cambios efectuados en los diccionarios
                Vias.Guardar()
            End If
        End If

    End Sub

#End Region

#End Region

#Region "Eventos Dependencias"

#Region "Eventos Internos"
    ''' <summary>
    ''' Takes the second-face reading as the name, collapses the second column and clears the main
    ''' highlight. The text box is read directly, so any manual edit made there is what gets taken.
    ''' </summary>
    Private Sub btnNombre_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        DocumentoActual.NombrePropio = txtNombrePropioBis.Text
        MostrarSoloUnCampoNombre()

        EliminarResaltoCampo(txtNombre)

    End Sub

    ''' <summary>
    ''' Same as the name button for the first surname, but it clears the highlight on both fields,
    ''' since CorreccionApellido1 highlights both.
    ''' </summary>
    Private Sub btnApellido1_Click(sender As Object, e As System.Windows.RoutedEventArgs)

        DocumentoActual.NombreApellidoPrimero = txtApellido1CaraB.Text

        MostrarSoloUnCampoApellido1()

        EliminarResaltoCampo(txtApellido1)
        EliminarResaltoCampo(txtApellido1CaraB)
    End Sub

    Private Sub btnApellido2_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        DocumentoActual.NombreApellidoSegundo = txtApellido2CaraB.Text
        MostrarSoloUnCampoApellido2()

        EliminarResaltoCampo(txtApellido2)
        EliminarResaltoCampo(txtApellido2CaraB)
    End Sub

    ''' <summary>
    ''' Zero-width columns hide the second reading and its accept button without removing them.
    ''' MostrarDosCamposNombre restores a star column for the reading and an auto column for the
    ''' button.
    ''' </summary>
    Public Sub MostrarSoloUnCampoNombre()

        ColumnaNombreCaraB.Width = AnchoCero
        ColumnaNombreIcono.Width = AnchoCero
    End Sub
    Public Sub MostrarDosCamposNombre()
        ColumnaNombreCaraB.Width = New GridLength(1, GridUnitType.Star)
        ColumnaNombreIcono.Width = GridLength.Auto

    End Sub

    Public Sub MostrarSoloUnCampoApellido1()
        ColumnaAp1Icono.Width = AnchoCero
        ColumnaAp1CaraB.Width = AnchoCero

    End Sub
    Public Sub MostrarDosCamposApellido1()
        ColumnaAp1CaraB.Width = New GridLength(1, GridUnitType.Star)
        ColumnaAp1Icono.Width = GridLength.Auto
    End Sub

    Public Sub MostrarSoloUnCampoApellido2()
        ColumnaAp2Icono.Width = AnchoCero
        ColumnaAp2CaraB.Width = AnchoCero
    End Sub

    Public Sub MostrarDosCamposApellido2()
        ColumnaAp2CaraB.Width = New GridLength(1, GridUnitType.Star)
        ColumnaAp2Icono.Width = GridLength.Auto
    End Sub

#End Region

#Region "Eventos Implementados"

    ''' <summary>
    ''' Highlighting is only the IsHighlighted flag of the field; how it looks is up to each
    ''' control.
    ''' </summary>
    Friend Sub ResaltarCampo(ByVal Campo As IHighligh) Implements IUsrCtrlDocIdentidad.ResaltarCampo
        Campo.IsHighlighted = True
    End Sub

    Friend Sub EliminarResaltoCampo(ByVal Campo As IHighligh) Implements IUsrCtrlDocIdentidad.EliminarResaltoCampo
        Campo.IsHighlighted = False
    End Sub

    Friend Function EstaResaltado(ByVal Campo As IHighligh) As Boolean Implements IUsrCtrlDocIdentidad.EstaResaltado
        Return Campo.IsHighlighted
    End Function

    Private Sub NoResaltarCamposVacios()

        CamposResaltables.ForEach(Sub(c)

                                      If TypeOf c Is IHighligh Then
                                          If String.IsNullOrEmpty(DirectCast(c, NtnTextBox).Text) Then
                                              c.IsHighlighted = False
                                          End If
                                      End If
                                  End Sub
                            )
    End Sub

    ''' <summary>
    ''' Clears every highlightable field. It runs on reset and before each accept, cancel, discard
    ''' and delete event, so the next document starts unmarked.
    ''' </summary>
    Private Sub NoResaltarNingúnCampo()
        For Each Campo As IHighligh In CamposResaltables
            If Not IsNothing(Campo) Then
                Campo.IsHighlighted = False
            End If

        Next
    End Sub
#End Region

#Region "Eventos nuestros"

    ''' <summary>
    ''' Re-evaluates the expiry highlight on every text change from parseability alone and ignores
    ''' confidence, so typing a valid date clears a highlight that low confidence had set.
    ''' </summary>
    Private Sub txtFechaCaducidad_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        Dim fecha As Date

        If Not Date.TryParse(txtFechaCaducidad.Text, fecha) Then
            ResaltarCampo(txtFechaCaducidad)
        Else
            EliminarResaltoCampo(txtFechaCaducidad)
        End If
    End Sub

    ''' <summary>
    ''' Same parse-only rule for the birth date text.
    ''' </summary>
    Private Sub txtFechaNacimiento_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        Dim fecha As Date

        If Not Date.TryParse(txtFechaNacimiento.Text, fecha) Then
            ResaltarCampo(txtFechaNacimiento)
        Else
            EliminarResaltoCampo(txtFechaNacimiento)
        End If
    End Sub

    Private Sub txtFechaExpedicion_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
    End Sub

    ''' <summary>
    ''' Any selection counts as confirming the province and clears its highlight.
    ''' </summary>
    Private Sub cmbProvincias_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        EliminarResaltoCampo(cmbProvincias)

    End Sub

    ''' <summary>
    ''' Does nothing before a document has been loaded; after that, any selection clears the
    ''' highlight.
    ''' </summary>
    Private Sub cmbProvinciaNacimiento_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Not IsNothing(DocumentoActual) Then
            EliminarResaltoCampo(cmbProvinciaNacimiento)
        End If

    End Sub

#End Region

#End Region

#Region "Validar Campos"
    ''' <summary>
    ''' Returns True without checks when validation is off or the type is acuse, cheque or barcode.
    ''' Otherwise each missing or unparsable field adds a line to one message, which is shown once
    ''' at the end so the user sees every problem together. The required fields depend on the
    ''' document type, as the type lists in each block show.
    ''' </summary>
    Private Function ValidarCampos() As Boolean
        Dim mensaje As String
        Dim blnResultado As Boolean = True
        Dim datFecha As Date
        Dim intAnyoFechaCadudidad As Integer

        If Not OpcionesGeneral.Default.ValidarDatos OrElse
            DocumentoActual.TipoDeDocumento = ntnTipoDocumento.AcuseRecibo OrElse
             DocumentoActual.TipoDeDocumento = ntnTipoDocumento.Cheque OrElse
             DocumentoActual.TipoDeDocumento >= ntnTipoDocumento.CodigoDeBarras1D And DocumentoActual.TipoDeDocumento <= ntnTipoDocumento.CodigoQR Then
            Return True
        End If

        mensaje = GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_DebeSolucionar) & Environment.NewLine
        If String.IsNullOrWhiteSpace(DocumentoActual.NumeroDocumento) Then
            mensaje &= vbTab & GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElNumero) & Environment.NewLine
            blnResultado = False
        End If

        If String.IsNullOrWhiteSpace(DocumentoActual.NombrePropio) Then
            mensaje &= vbTab & GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElNombre) & Environment.NewLine
            blnResultado = False
        End If

        If String.IsNullOrWhiteSpace(DocumentoActual.NombreApellidoPrimero) Then
            mensaje &= vbTab & GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElPrimer) & Environment.NewLine
            blnResultado = False
        End If

        If Not (DocumentoActual.TipoDeDocumento = ntnTipoDocumento.CartaPortugal OrElse DocumentoActual.TipoDeDocumento = ntnTipoDocumento.AutorizacionResidencia OrElse
                DocumentoActual.TipoDeDocumento = ntnTipoDocumento.AutorizacionResidenciaNoComunitario OrElse
                DocumentoActual.TipoDeDocumento = ntnTipoDocumento.Idem OrElse
                DocumentoActual.TipoDeDocumento = ntnTipoDocumento.PermisoConducirExtranjero) Then

            ' An expiry year of 9999 marks a permanent document, and only then is the issue date
            ' not required. An unparsable expiry gives year 0, so the issue date is still
            ' required.
            Dim blnEsPerm As Boolean = DateTime.TryParse(DocumentoActual.FechaCaducidad, datFecha)
            If blnEsPerm Then
                intAnyoFechaCadudidad = datFecha.Year
            Else
                intAnyoFechaCadudidad = 0
            End If

            If intAnyoFechaCadudidad <> 9999 Then

                If Not Date.TryParse(DocumentoActual.FechaExpedicion, datFecha) Then
                    mensaje &= vbTab & GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElFormato) & Environment.NewLine
                    blnResultado = False
                End If

            End If

            If String.IsNullOrWhiteSpace(DocumentoActual.ProvinciaNacimiento) Then
                mensaje &= vbTab & GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_LaProvincia) & Environment.NewLine
                blnResultado = False
            End If

            If Not DocumentoActual.TipoDeDocumento = ntnTipoDocumento.DocumentoInternacional Then
                'Los documentos internacionales (inmunidad diplomatica) no tienen lugar de nacimiento
                If String.IsNullOrWhiteSpace(DocumentoActual.LugarNacimiento) Then
                    mensaje &= vbTab & GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElLugar) & Environment.NewLine
                    blnResultado = False
                End If
            End If
        End If


        ' Idem is the only type excused from valid expiry and birth dates.
        If Not DocumentoActual.TipoDeDocumento = ntnTipoDocumento.Idem Then

            If Not Date.TryParse(DocumentoActual.FechaCaducidad, datFecha) Then
                mensaje &= vbTab & GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElFormato) & Environment.NewLine
                blnResultado = False
            End If

            If Not Date.TryParse(DocumentoActual.FechaNacimiento, datFecha) Then
                mensaje &= vbTab & GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElFormatoFechaNacimiento) & Environment.NewLine
                blnResultado = False
            End If

        End If

        If Not DocumentoActual.TipoDeDocumento = ntnTipoDocumento.AutorizacionResidenciaNoComunitario AndAlso
            Not DocumentoActual.TipoDeDocumento = ntnTipoDocumento.DocumentoInternacional AndAlso
            Not DocumentoActual.TipoDeDocumento = ntnTipoDocumento.Idem AndAlso
            Not DocumentoActual.TipoDeDocumento = ntnTipoDocumento.PermisoConducirExtranjero Then
            'Los documentos internacionales no contienen la información del domicilio

            If String.IsNullOrWhiteSpace(DocumentoActual.Domicilio) Then
                mensaje &= vbTab & GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElDomicilio) & Environment.NewLine
                blnResultado = False
            End If

            If String.IsNullOrWhiteSpace(DocumentoActual.Localidad) Then
                mensaje &= vbTab & GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_LaLocalidad) & Environment.NewLine
                blnResultado = False
            End If

            If String.IsNullOrWhiteSpace(DocumentoActual.Provincia) Then
                mensaje &= vbTab & GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_LaProvincia2) & Environment.NewLine
                blnResultado = False
            End If

        End If


        If Not DocumentoActual.TipoDeDocumento = ntnTipoDocumento.DocumentoInternacional Then
            If String.IsNullOrWhiteSpace(DocumentoActual.Nacion) Then
                mensaje &= vbTab & GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_LaNacion) & Environment.NewLine
                blnResultado = False
            End If

            If String.IsNullOrWhiteSpace(DocumentoActual.CodigoPais) Then
                mensaje &= vbTab & GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElCodigo) & Environment.NewLine
                blnResultado = False
            End If
        End If

        If Not blnResultado Then MessageBox.Show(mensaje, GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_MsgBoxInformacion))

        Return blnResultado
    End Function

#End Region

#Region "Botones Aceptar - Procesar"


    ''' <summary>
    ''' Enables or disables the four action buttons together with the three second-reading accept
    ''' buttons, so after an unload none of them responds.
    ''' </summary>
    Private Sub EstablecerEstadobotones(ByVal enabled As Boolean)
        BtnAceptar.IsEnabled = enabled
        BtnCancelar.IsEnabled = enabled
        BtnDescartar.IsEnabled = enabled
        BtnEliminar.IsEnabled = enabled
        btnApellido1.IsEnabled = enabled
        btnApellido2.IsEnabled = enabled
        btnNombre.IsEnabled = enabled
    End Sub


    ''' <summary>
    ''' Visibility is applied only to the four action buttons. MostrandoBotones records whether they
    ''' are now Visible, so Hidden and Collapsed both read as False.
    ''' </summary>
    Private Sub MostrarBotones(ByVal enabled As Visibility)
        BtnAceptar.Visibility = enabled
        BtnCancelar.Visibility = enabled
        BtnDescartar.Visibility = enabled
        BtnEliminar.Visibility = enabled
        _MostrandoBotones = enabled = Visibility.Visible

    End Sub


    ''' <summary>
    ''' Shows or hides the second-reading fields and their accept buttons for all three name rows at
    ''' once, independently of the column widths set by the Mostrar methods.
    ''' </summary>
    Public Sub MostrarBotonesBis(ByVal enabled As Visibility)
        btnNombre.Visibility = enabled
        txtNombrePropioBis.Visibility = enabled
        btnApellido1.Visibility = enabled
        txtApellido1CaraB.Visibility = enabled
        btnApellido2.Visibility = enabled
        txtApellido2CaraB.Visibility = enabled
    End Sub

    ''' <summary>
    ''' Toggles only Aceptar and Cancelar, leaving Descartar and Eliminar as they are.
    ''' </summary>
    Public Sub ManejarAceptarCancelar(status As Boolean)
        BtnAceptar.IsEnabled = status
        BtnCancelar.IsEnabled = status
    End Sub

#End Region

#Region "Eventos Enrutados"

    ''' <summary>
    ''' Every event bubbles, so any ancestor element can handle it. Avisos uses its own handler type
    ''' so the warnings list travels in the arguments.
    ''' </summary>
    Public Shared ReadOnly AceptarEvent As RoutedEvent = EventManager.RegisterRoutedEvent("Aceptar", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UsrCtrlDocIdentidadVertical))
    Public Shared ReadOnly CancelarEvent As RoutedEvent = EventManager.RegisterRoutedEvent("Cancelar", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UsrCtrlDocIdentidadVertical))
    Public Shared ReadOnly DescartarEvent As RoutedEvent = EventManager.RegisterRoutedEvent("Descartar", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UsrCtrlDocIdentidadVertical))
    Public Shared ReadOnly EliminarEvent As RoutedEvent = EventManager.RegisterRoutedEvent("Eliminar", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UsrCtrlDocIdentidadVertical))
    Public Shared ReadOnly CambioDeDocumentoEvent As RoutedEvent = EventManager.RegisterRoutedEvent("CambioDeDocumento", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UsrCtrlDocIdentidadVertical))
    Public Shared ReadOnly AvisosEvent As RoutedEvent = EventManager.RegisterRoutedEvent("Avisos", RoutingStrategy.Bubble, GetType(Action(Of Object, AvisosRoutedEventArgs)), GetType(UsrCtrlDocIdentidadVertical))

    ''' <summary>
    ''' Wraps the routed event so VB code can use AddHandler and RemoveHandler; raising it goes
    ''' through the element's RaiseEvent with the routed arguments.
    ''' </summary>
    Public Custom Event Aceptar As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(AceptarEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(AceptarEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event

    Public Custom Event Cancelar As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(CancelarEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(CancelarEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event

    Public Custom Event Descartar As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(DescartarEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(DescartarEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event

    Public Custom Event Eliminar As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(EliminarEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(EliminarEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event

    Public Custom Event CambioDeDocumento As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(CambioDeDocumentoEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(CambioDeDocumentoEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Accept runs in this order: validate, rebuild the document from the controls in manual mode,
    ''' update the dictionaries, run hotel management, print the LOPD form, clear highlights and
    ''' raise Aceptar. AndAlso means a cancelled dictionary confirmation also skips hotel
    ''' management, and a False from either stops everything that follows.
    ''' </summary>
    Private Sub RaiseAceptarEvent()
        If ValidarCampos() Then
            If Main.EstoyProcesandoManual Then
                procesarDocumentoManual()
            End If
            If RealizarGestionDeDiccionarios() AndAlso New ControladorGestionHotelera().RealizarGestionHotelera(DocumentoActual) Then
                Dim lopd As New LopdViewModel
                Dim configuracion As New ConfiguracionLOPD
                configuracion = lopd.LeerConfiguracion()
                ' Printing needs a configuration that was read and is active; a Nothing
                ' configuration skips it.
                If Not IsNothing(configuracion) AndAlso configuracion.Activado Then
                    lopd.Imprimir(DocumentoActual)
                End If
                NoResaltarNingúnCampo()
                Dim newEventArgs As New RoutedEventArgs(AceptarEvent)
                Me.RaiseEvent(newEventArgs)
            End If
        End If
    End Sub

    Private Sub limpiarpanel()
        ComboTipoDoc.Text = String.Empty
        txtDNI.Text = String.Empty
        txtNombre.Text = String.Empty
        txtApellido1.Text = String.Empty
        txtApellido2.Text = String.Empty
        txtFechaCaducidad.Text = String.Empty
        dateFechaExpedicion.Text = String.Empty
        txtLugarNacimiento.Text = String.Empty
        Ttip_txtFechaNacimiento.Content = String.Empty
        cmbSexo.Text = String.Empty
        txtNombrePadres.Text = String.Empty
        txtDomicilio.Text = String.Empty
        txtLocalidad.Text = String.Empty
        cmbProvincias.Text = String.Empty
        cmbNacion.Text = String.Empty
        DocumentoActual = Nothing
    End Sub

    ''' <summary>
    ''' Builds a new document from the controls; the number, nation and birth date come from the
    ''' tooltips, which ActualizarToolTip and DockPanelPrincipal_TextChanged fill from the fields.
    ''' The XML path is the configured folder plus the document number and ".xml", so equal numbers
    ''' give the same path. The result replaces DocumentoActual, while CopiaInicialDocumento stays
    ''' as the baseline for the dictionary comparison that follows.
    ''' </summary>
    Private Function procesarDocumentoManual() As IntnDocumentoIdentidad
        Dim documento As New ntnDocumentoIdentidad
        documento.TipoDeDocumento = CType(ComboTipoDoc.SelectedValue, ntnTipoDocumento)
        documento.NumeroDocumento = CStr(TtiptxtDNI.Content)
        documento.NombrePropio = txtNombre.Text
        documento.NombreApellidoPrimero = txtApellido1.Text
        documento.NombreApellidoSegundo = txtApellido2.Text
        documento.FechaCaducidad = txtFechaCaducidad.Text
        documento.FechaExpedicion = dateFechaExpedicion.Text
        documento.LugarNacimiento = txtLugarNacimiento.Text
        documento.ProvinciaNacimiento = cmbProvinciaNacimiento.Text
        documento.Nacion = CStr(TTip_cmbNacion.Content)
        documento.FechaNacimiento = CStr(Ttip_txtFechaNacimiento.Content)
        documento.Sexo = CType(cmbSexo.SelectedValue, ntnSexo)
        documento.NombrePadres = txtNombrePadres.Text
        documento.Domicilio = txtDomicilio.Text
        documento.Localidad = txtLocalidad.Text
        documento.Provincia = cmbProvincias.Text
        documento.NacionEmisora = cmbNacion.Text
        Dim rutaXml As String = String.Empty
        rutaXml = Path.Combine(OpcionesCarpetas.Default.PathCarpetaXML, String.Format("{0}.xml", documento.NumeroDocumento))
        documento.SerializaraXML(rutaXml)
        DocumentoActual = documento
        Return documento
    End Function

    ''' <summary>
    ''' Places a confirmation bubble above the button. PointToScreen returns device pixels while
    ''' window Top and Left use 96-dpi units, so the point is scaled by 96/dpi: at 150% scaling M11
    ''' is 1.5, dpi is 144, and device x 300 becomes 200. The button must be in a displayed window,
    ''' since FromVisual gives Nothing otherwise.
    ''' </summary>
    Private Function ObtenerBocadilloSobreBoton(ByVal btn As Button) As BocadilloAceptarProcesar
        Dim bocadillo As New BocadilloAceptarProcesar
        Dim fuente As PresentationSource = PresentationSource.FromVisual(btn)
        Dim dpiX As Double = 96 * fuente.CompositionTarget.TransformToDevice.M11
        Dim dpiY As Double = 96 * fuente.CompositionTarget.TransformToDevice.M22
        Dim punto As Point
        punto = btn.PointToScreen(punto)
        bocadillo.Top = punto.Y * 96 / dpiY - bocadillo.Height
        bocadillo.Left = punto.X * 96 / dpiX + btn.ActualWidth / 2 - bocadillo.Width / 2.3
        Return bocadillo
    End Function

    ''' <summary>
    ''' Cancel, discard and delete each ask for confirmation in the bubble first. A False result
    ''' returns without touching highlights or raising the event.
    ''' </summary>
    Private Sub RaiseCancelarEvent()
        Dim newEventArgs As RoutedEventArgs
        If Not ObtenerBocadilloSobreBoton(BtnCancelar).ShowDialog() Then
            Return
        End If
        NoResaltarNingúnCampo()
        newEventArgs = New RoutedEventArgs(CancelarEvent)
        Me.RaiseEvent(newEventArgs)
    End Sub

    ''' <summary>
    ''' Discard sets its own title and text on the bubble, while cancel keeps the bubble's defaults.
    ''' </summary>
    Private Sub RaiseDescartarEvent()
        Dim bocadillo As BocadilloAceptarProcesar = ObtenerBocadilloSobreBoton(BtnDescartar)
        bocadillo.Titulo = GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_RaiseDescartarEvent_WinTitulo)
        bocadillo.Texto = GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_RaiseDescartarEvent_WinTexto)
        Dim newEventArgs As RoutedEventArgs
        If Not bocadillo.ShowDialog() Then
            Return
        End If
        NoResaltarNingúnCampo()
        newEventArgs = New RoutedEventArgs(DescartarEvent)
        Me.RaiseEvent(newEventArgs)
    End Sub

    ''' <summary>
    ''' Delete sets its own title and a blank text made of spaces before asking.
    ''' </summary>
    Private Sub RaiseEliminarEvent()
        Dim bocadillo As BocadilloAceptarProcesar = ObtenerBocadilloSobreBoton(BtnEliminar)
        bocadillo.Titulo = GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_RaiseEliminarEvent_WinTitulo)
        bocadillo.Texto = "                   "
        Dim newEventArgs As RoutedEventArgs
        If Not bocadillo.ShowDialog() Then
            Return
        End If
        NoResaltarNingúnCampo()
        newEventArgs = New RoutedEventArgs(EliminarEvent)
        Me.RaiseEvent(newEventArgs)
    End Sub

    ''' <summary>
    ''' Raised only from ComboTipoDoc_SelectionChanged, and only when the user changed the type.
    ''' </summary>
    Private Sub RaiseCambioDeDocumento()
        Dim newEventArgs As New RoutedEventArgs(CambioDeDocumentoEvent)
        Me.RaiseEvent(newEventArgs)
    End Sub

#End Region

#Region "PasarCampos"
    ''' <summary>
    ''' A general option can force every field to be visible; otherwise visibility follows the
    ''' document type through the controller.
    ''' </summary>
    Private Sub OcultarCamposPorTipo()
        If Not OpcionesGeneral.Default.MostrarTodosLosCampos Then
            ControladorVisibilidadCampos.establecerVisibilidad(DocumentoActual.TipoDeDocumento)
        Else
            ControladorVisibilidadCampos.MostrarTodos()
        End If

    End Sub
#End Region

#Region "ToolTips"
    ''' <summary>
    ''' Copies each field's current text into its tooltip after a load. An empty name hides and
    ''' disables its tooltip, and an empty locality collapses its tooltip.
    ''' DockPanelPrincipal_TextChanged sets Visibility again as the text changes.
    ''' </summary>
    Private Sub ActualizarToolTip()
        If String.IsNullOrEmpty(txtNombre.Text) Then
            TtipTxtNombre.Visibility = Windows.Visibility.Hidden
            TtipTxtNombre.IsEnabled = False
        Else
            TtipTxtNombre.Content = txtNombre.Text
        End If
        TtiptxtLugarNacimiento.Content = txtLugarNacimiento.Text
        If String.IsNullOrEmpty(txtLocalidad.Text) Then
            TtiptxtLocalidad.Visibility = Windows.Visibility.Collapsed
        Else
            TtiptxtLocalidad.Content = txtLocalidad.Text
        End If
        TtiptxtDomicilioI.Content = txtDomicilio.Text
        TtiptxtNombrePadres.Content = txtNombrePadres.Text
        TtiptxtDNI.Content = txtDNI.Text
        TtiptxtApellido2.Content = txtApellido2.Text
        TtiptxtApellido1.Content = txtApellido1.Text
        Ttip_txtFechaNacimiento.Content = txtFechaNacimiento.Text

        Ttip_txtFechaCaducidad.Content = txtFechaCaducidad.Text
        Ttip_dateFechaExpedicion.Content = dateFechaExpedicion.Text

        TTip_cmbTrigrama.Content = cmbTrigrama.Text
        TTip_cmbSexo.Content = cmbSexo.Text
        TTip_cmbProvincias.Content = cmbProvincias.Text
        TTip_cmbProvinciaNacimiento.Content = cmbProvinciaNacimiento.Text
        TTip_cmbProvinciaNacimiento.Content = cmbProvinciaNacimiento.Text
        TTip_cmbNacion.Content = cmbNacion.Text

    End Sub

    ''' <summary>
    ''' TextChanged bubbles from the child fields up to this panel, so one handler keeps every
    ''' tooltip in step with its field. The source must be a Control, since it is cast before any
    ''' type test. Fields whose ToolTip is a plain string are left alone. Handled is set only when a
    ''' tooltip was updated.
    ''' </summary>
    Private Sub DockPanelPrincipal_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        Dim cadTexto As String = String.Empty
        Dim ToolTipARellenar As System.Windows.Controls.ToolTip = Nothing

        If TypeOf DirectCast(e.Source, Control).ToolTip Is String Then
            'Es un string, no un control
            Return
        End If

        If TypeOf e.Source Is TextBox Then
            ToolTipARellenar = DirectCast(DirectCast(e.Source, TextBox).ToolTip, System.Windows.Controls.ToolTip)
            cadTexto = DirectCast(e.Source, TextBox).Text
        ElseIf TypeOf e.Source Is NtnComboBox Then
            ToolTipARellenar = DirectCast(DirectCast(e.Source, NtnComboBox).ToolTip, System.Windows.Controls.ToolTip)
            cadTexto = DirectCast(e.Source, NtnComboBox).Text
        ElseIf TypeOf e.Source Is DatePicker Then
            ToolTipARellenar = DirectCast(DirectCast(e.Source, DatePicker).ToolTip, System.Windows.Controls.ToolTip)
            cadTexto = DirectCast(e.Source, DatePicker).Text
        End If

        If Not IsNothing(ToolTipARellenar) Then
            ToolTipARellenar.Content = cadTexto
            If String.IsNullOrEmpty(cadTexto) Then
                ToolTipARellenar.Visibility = Windows.Visibility.Hidden
            Else
                ToolTipARellenar.Visibility = Windows.Visibility.Visible
            End If
            e.Handled = True
        End If

    End Sub
#End Region

#Region "Eventos Extras"
    ''' <summary>
    ''' Spell checking on the name and surname fields is off for foreign driving permits and on for
    ''' every other type. It is re-run after the country changes.
    ''' </summary>
    Private Sub ControlDiccionarioOffice()
        If Not IsNothing(DocumentoActual) Then
            Dim controlarSoftware As Boolean = Not DocumentoActual.TipoDeDocumento = ntnTipoDocumento.PermisoConducirExtranjero
            txtNombre.SpellCheck.IsEnabled = controlarSoftware
            txtApellido1.SpellCheck.IsEnabled = controlarSoftware
            txtApellido2.SpellCheck.IsEnabled = controlarSoftware
        End If
    End Sub

    ''' <summary>
    ''' A type change is reported only when it comes from the user (keyboard focus or mouse capture
    ''' on the combo), Aceptar is enabled and no load is in progress. CambioDoc is cleared on every
    ''' call, so after a load the next user selection is reported.
    ''' </summary>
    Private Sub ComboTipoDoc_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)

        If (ComboTipoDoc.IsKeyboardFocused = True Or ComboTipoDoc.IsMouseCaptureWithin) And BtnAceptar.IsEnabled = True And Not CambioDoc Then
            RaiseCambioDeDocumento()
            txtDNI.Focus()
        End If
        CambioDoc = False

        e.Handled = True
    End Sub

    ''' <summary>
    ''' True when there is no document, the event added no item, the picker has no date, or its text
    ''' is empty; the date handlers then skip all warning work. Because it returns Object, callers
    ''' convert it with CBool.
    ''' </summary>
    Private Function NoDeberiaCalcularAvisos(ByVal fecha As Date?, ByVal fechaString As String, e As System.Windows.Controls.SelectionChangedEventArgs) As Object
        Return DocumentoActual Is Nothing OrElse
               (e.AddedItems.Count = 0 Or
               Not fecha.HasValue) OrElse
               String.IsNullOrEmpty(fechaString)
    End Function

    ''' <summary>
    ''' An issue date in the future gives a negative DateDiff (tomorrow gives -1) and is highlighted
    ''' every time. The message box appears only once per loaded document, because bAvisoFechaExp
    ''' stays set until reset. Today or earlier clears the highlight.
    ''' </summary>
    Private Sub dateFechaExpedicion_SelectedDateChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Not CBool(NoDeberiaCalcularAvisos(dateFechaExpedicion.SelectedDate, dateFechaExpedicion.Text, e)) Then

            If IsDate(dateFechaExpedicion.Text) Then
                If DateDiff(DateInterval.Day, dateFechaExpedicion.SelectedDate.Value, Date.Today) < 0 Then
                    If Not bAvisoFechaExp Then
                        MessageBox.Show(GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_dateFechaExpedicion_SelectedDateChanged_MsgBoxLaFecha), GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_dateFechaExpedicion_SelectedDateChanged_MsgBoxFechaExpedicion), MessageBoxButton.OK, MessageBoxImage.Information)
                    End If

                    ResaltarCampo(dateFechaExpedicion)

                    bAvisoFechaExp = True

                Else
                    EliminarResaltoCampo(dateFechaExpedicion)
                End If
            End If

            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the warnings first, then highlights an expired document. DateDiff from expiry to
    ''' today is positive once the date has passed, so yesterday gives 1 and is highlighted while
    ''' today gives 0 and is not.
    ''' </summary>
    Private Sub txtFechaCaducidad_SelectedDateChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Not CBool(NoDeberiaCalcularAvisos(txtFechaCaducidad.SelectedDate, txtFechaCaducidad.Text, e)) Then

            CalcularAvisos()
            If IsDate(txtFechaCaducidad.Text) Then
                'Indicar que el DNI esta caducado
                If DateDiff(DateInterval.Day, txtFechaCaducidad.SelectedDate.Value, Date.Today) > 0 Then
                    ResaltarCampo(txtFechaCaducidad)
                Else
                    EliminarResaltoCampo(txtFechaCaducidad)
                End If
            End If

            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' A future birth date is highlighted, with a message only the first time. Otherwise a holder
    ''' under 18 by the DateDiff year count is highlighted without a message. DateDiff with
    ''' DateInterval.Year counts changes of year number, so for a birth in December of year Y it
    ''' already returns 18 in January of Y+18.
    ''' </summary>
    Private Sub txtFechaNacimiento_SelectedDateChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Not CBool(NoDeberiaCalcularAvisos(txtFechaNacimiento.SelectedDate, txtFechaNacimiento.Text, e)) Then

            CalcularAvisos()

            If IsDate(txtFechaNacimiento.Text) Then

                If DateDiff(DateInterval.Day, txtFechaNacimiento.SelectedDate.Value, Date.Today) < 0 Then
                    If Not bAvisoFechaNac Then
                        MessageBox.Show(GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_txtFechaNacimiento_SelectedDateChanged_MsgBoxCompruebeFecha), GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_txtFechaNacimiento_SelectedDateChanged_MsgBoxFechaNacimiento), MessageBoxButton.OK, MessageBoxImage.Information)
                    End If

                    ResaltarCampo(txtFechaNacimiento)

                    bAvisoFechaNac = True

                ElseIf DateDiff(DateInterval.Year, txtFechaNacimiento.SelectedDate.Value, Date.Today) < 18 Then
                    ResaltarCampo(txtFechaNacimiento)

                Else
                    EliminarResaltoCampo(txtFechaNacimiento)

                End If
            End If

            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Keeps the nation combo in step with the trigram. Nothing happens when the selection already
    ''' equals the document's country code or the trigram has no country name. The nation handler is
    ''' detached while its selection is set, so it cannot translate the value back into the trigram
    ''' combo. The nationality is taken from the trigram.
    ''' </summary>
    Private Sub cmbTrigrama_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        ' Cambiamos la nacion en función del pais
        Dim Trigrama As String = CStr(DirectCast(sender, NtnComboBox).SelectedItem)

        If DocumentoActual.CodigoPais = Trigrama Then
            Return
        End If

        If Not IsNothing(Trigrama) Then
            Dim NuevoPais As String
            NuevoPais = PaisesInformacion.ObtenerNombrePais(Trigrama)
            If Not String.IsNullOrEmpty(NuevoPais) Then
                If Not cmbNacion.SelectedItem = NuevoPais Then
                    RemoveHandler cmbNacion.SelectionChanged, AddressOf cmbNacion_SelectionChanged
                    cmbNacion.SelectedItem = NuevoPais
                    DocumentoActual.Nacionalidad = PaisesInformacion.ObtenerNacionalidadDesdeTrigrama(Trigrama)
                    AddHandler cmbNacion.SelectionChanged, AddressOf cmbNacion_SelectionChanged
                    ControlDiccionarioOffice()
                    e.Handled = True
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Mirror of cmbTrigrama_SelectionChanged: a nation change looks up its trigram and selects it
    ''' with the trigram handler detached, so the two handlers never trigger each other. The
    ''' nationality again comes from the trigram.
    ''' </summary>
    Private Sub cmbNacion_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        Dim Nacion As String = CStr(DirectCast(sender, NtnComboBox).SelectedItem)
        If DocumentoActual.Nacion <> Nacion Then
            If Not IsNothing(Nacion) Then
                Dim NuevoTrigrama As String
                NuevoTrigrama = PaisesInformacion.ObtenerTrigrama(Nacion)
                If Not String.IsNullOrEmpty(NuevoTrigrama) Then
                    If Not cmbTrigrama.SelectedItem = NuevoTrigrama Then
                        RemoveHandler cmbTrigrama.SelectionChanged, AddressOf cmbTrigrama_SelectionChanged
                        cmbTrigrama.SelectedItem = NuevoTrigrama
                        DocumentoActual.Nacionalidad = PaisesInformacion.ObtenerNacionalidadDesdeTrigrama(NuevoTrigrama)
                        AddHandler cmbTrigrama.SelectionChanged, AddressOf cmbTrigrama_SelectionChanged
                        ControlDiccionarioOffice()
                        e.Handled = True
                    End If
                End If
            End If
        End If

    End Sub

#End Region

#Region "Avisos"

    ''' <summary>
    ''' Declared Friend, so only this assembly can subscribe. Listeners get the complete warnings
    ''' list every time, and an empty list means clear.
    ''' </summary>
    Friend Custom Event Avisos As Action(Of Object, AvisosRoutedEventArgs)
        AddHandler(ByVal value As Action(Of Object, AvisosRoutedEventArgs))
            Me.AddHandler(AvisosEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As Action(Of Object, AvisosRoutedEventArgs))
            Me.RemoveHandler(AvisosEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As AvisosRoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' The original field panel saved by the constructor; SalirDeModoAcudeDeRecibo puts it back
    ''' into PanelDeCampos.
    ''' </summary>
    Private Property placeHolder As UIElement


    Private Sub RaiseAvisos(ByVal listaAvisos As List(Of String))
        Dim myEventArgs As AvisosRoutedEventArgs
        myEventArgs = New AvisosRoutedEventArgs(UsrCtrlDocIdentidadVertical.AvisosEvent, listaAvisos)
        Me.RaiseEvent(myEventArgs)
    End Sub

    Private Sub RaiseResetAvisos()
        Dim myEventArgs As AvisosRoutedEventArgs
        myEventArgs = New AvisosRoutedEventArgs(UsrCtrlDocIdentidadVertical.AvisosEvent, New List(Of String))
        Me.RaiseEvent(myEventArgs)
    End Sub

    ''' <summary>
    ''' Builds the whole list from scratch on each call, so listeners can replace what they show.
    ''' PERMANENTE depends on exact expiry texts rather than the parsed date, while CADUCADO and
    ''' MENOR use the picker dates. ROTADO180 is skipped for unknown and non-conforming passport
    ''' types, and ALTERNADAS comes straight from the document.
    ''' </summary>
    Private Sub CalcularAvisos()
        Dim listaAvisos As New List(Of String)

        If IsDate(txtFechaCaducidad.Text) Then
            If txtFechaCaducidad.Text = "31/12/9999" OrElse txtFechaCaducidad.Text = "31/12/2099" Then
                listaAvisos.Add("PERMANENTE")
            End If
            'caducado
            If DateDiff(DateInterval.Day, txtFechaCaducidad.SelectedDate.Value, Date.Today) > 0 Then
                listaAvisos.Add("CADUCADO")
            End If
        End If

        'menor
        If Not IsNothing(txtFechaNacimiento.SelectedDate) Then
            If IsDate(txtFechaNacimiento.SelectedDate.Value) Then
                If DateDiff(DateInterval.Year, txtFechaNacimiento.SelectedDate.Value, Date.Today) < 18 Then
                    listaAvisos.Add("MENOR")
                End If
            End If
        End If

        If Not DocumentoActual.TipoDeDocumento = ntnTipoDocumento.Desconocido AndAlso
            Not DocumentoActual.TipoDeDocumento = ntnTipoDocumento.PasaporteNoConforme Then

            If DocumentoActual.RotacionCaraA = 180 OrElse
               DocumentoActual.RotacionCaraB = 180 Then
                listaAvisos.Add("ROTADO180")
            End If

        End If

        If DocumentoActual.CarasAlternadas Then
            listaAvisos.Add("ALTERNADAS")
        End If

        RaiseAvisos(listaAvisos)
    End Sub
#End Region

#Region "Modo Acuse De Recibos"
    ''' <summary>
    ''' True while PanelDeCampos holds the acuse panel instead of the identity fields.
    ''' ObtenerDocumento and DescargarDocumento branch on it.
    ''' </summary>
    Private Property ModoAcuseReciboActivado As Boolean
    Private Property IdAcuseActual As String

    ''' <summary>
    ''' Replaces the fields with a new acuse panel unless the same acuse, compared by Id, is already
    ''' shown. Repeated calls for the same acuse therefore keep the existing panel and its state.
    ''' </summary>
    Public Sub EntrarEnModoAcudeDeRecibo(ByVal acuse As AcuseRecibo)
        If Not ModoAcuseReciboActivado OrElse Not acuse.Id = Me.IdAcuseActual Then
            Me.PanelDeCampos.Children.Clear()
            Me.PanelDeCampos.Children.Add(New UsrCtrlAcuseRecibos(acuse))
            ModoAcuseReciboActivado = True
            IdAcuseActual = acuse.Id
        End If

    End Sub

    ''' <summary>
    ''' Restores the original fields without checking the current mode, so a call outside acuse mode
    ''' just puts the same placeholder back.
    ''' </summary>
    Public Sub SalirDeModoAcudeDeRecibo()
        Me.PanelDeCampos.Children.Clear()
        Me.PanelDeCampos.Children.Add(Me.placeHolder)
        Me.ModoAcuseReciboActivado = False
    End Sub

    ''' <summary>
    ''' Requires acuse mode: the first panel child is cast to the acuse panel, so a call while the
    ''' identity fields are shown throws InvalidCastException.
    ''' </summary>
    Private Sub CargarDocumentoAcuseRecibo(ByVal Documento As ntnDocumentoIdentidad)
        CType(Me.PanelDeCampos.Children(0), UsrCtrlAcuseRecibos).CargarAcuse(Documento.ResultadoAcuseRecibo)
    End Sub

#End Region

#Region "Escalador de fuente"

    ''' <summary>
    ''' The first size change is ignored and scaling starts from the second. dbFuenteSise goes from
    ''' 0 to 1 to 2 and then holds the current font size. Handled stops the event from bubbling
    ''' further.
    ''' </summary>
    Private Sub UsrCtrlDocIdentidadVertical_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged

        If dbFuenteSise = 0 Then
            dbFuenteSise = 1
        ElseIf dbFuenteSise = 1 Then
            dbFuenteSise = 2
            CambiarFuenteSize(CInt(e.NewSize.Height))
        Else
            CambiarFuenteSize(CInt(e.NewSize.Height))
        End If

        e.Handled = True
    End Sub

    ''' <summary>
    ''' Picks a font size and a vertical separator margin from the control height, in bands from 9
    ''' up to 18. A height of 600 falls in the band up to 625: font 14, margins 5 at top and bottom
    ''' and 2 at the sides. The font is set only when it differs from the last size, and
    ''' SetCurrentValue keeps any binding or style on FontSize. The margin changes only together
    ''' with the font.
    ''' </summary>
    Private Sub CambiarFuenteSize(ByVal IntAltoVentan As Integer)
        Dim dbNuevoTamanio As Double = 0
        Dim thmMargenSep As Thickness

        thmMargenSep = New Thickness
        thmMargenSep.Left = 2
        thmMargenSep.Right = 2

        Select Case IntAltoVentan
            Case Is <= 375
                thmMargenSep.Bottom = 1
                dbNuevoTamanio = 9
                thmMargenSep.Top = 1
            Case Is <= 450
                thmMargenSep.Bottom = 1
                dbNuevoTamanio = 10
                thmMargenSep.Top = 1
            Case Is <= 535
                thmMargenSep.Bottom = 1
                dbNuevoTamanio = 11
                thmMargenSep.Top = 1
            Case Is <= 560
                ' On the first scaled call, while the counter is still 2, a height in this band
                ' records 12 as the current size. The comparison below then finds no change, and
                ' the font and margin stay as they are.
                If dbFuenteSise = 2 Then
                    dbFuenteSise = 12
                End If
                thmMargenSep.Bottom = 2
                thmMargenSep.Top = 2
                dbNuevoTamanio = 12
            Case Is <= 625
                thmMargenSep.Bottom = 5
                thmMargenSep.Top = 5
                dbNuevoTamanio = 14
            Case Is <= 700
                thmMargenSep.Bottom = 10
                thmMargenSep.Top = 10
                dbNuevoTamanio = 16
            Case Else
                thmMargenSep.Bottom = 15
                thmMargenSep.Top = 15
                dbNuevoTamanio = 18
        End Select
        If dbFuenteSise <> dbNuevoTamanio Then

            dbFuenteSise = dbNuevoTamanio
            Me.SetCurrentValue(FontSizeProperty, dbFuenteSise)

            If thmMargenSep.Bottom > 0 Then
                Me.PrimerSeparador.Margin = thmMargenSep
            End If

        End If
    End Sub
    ''' <summary>
    ''' Completion handler that makes the main dock panel visible once the storyboard finishes.
    ''' </summary>
    Private Sub storyboardCompleted1(sender As Object, e As EventArgs)
        Me.DockPanelPrincipal.Visibility = Visibility.Visible
    End Sub
#End Region

End Class
