' Drives a WPF options panel for digitizing identity documents. It fills a scanner selector, a
' paper-source selector with localized labels, a 0–999 delay counter, and a single-sided switch
' that reshapes the main window. The constructor builds the paper-source list, loads the scanner
' list through CargarCombos, picks the saved scanner in establecerValorInicialCombo, seeds the
' delay text and computes the delay panel's visibility; the Loaded handler later binds and
' relabels the paper sources. Scanner choices are written through Core.ntnIdentidad configuration
' objects, and flagCreandoPantalla makes the first scanner SelectionChanged a no-op. Changing the
' paper source or the configuration-window checkbox re-evaluates
' EstablecerVisibilidadRetardoEscaner.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports Lorvivex.DigiIdentidad.Localization
Imports System.Collections.ObjectModel
Imports WPFLocalizeExtension

Partial Public Class ntnOpcionesDigitalizacion

    ''' <summary>
    ''' Items for ComboOrigenPapel, created per instance in the constructor with texts resolved at
    ''' that moment; they are bound to the combo only in OnLoad, where the texts are fetched again.
    ''' </summary>
    Public Property ContentComboPaperSource As List(Of AyudaEnumerado)

    ''' <summary>
    ''' Maps each paper source to its resource key so OnLoad can fetch the text in the current
    ''' language; every ID in ContentComboPaperSource needs an entry here, or the lookup in OnLoad
    ''' throws KeyNotFoundException.
    ''' </summary>
    Private Shared Property PaperSourceDic As Dictionary(Of Core.eEscanerOrigenPapel, String)

    ''' <summary>
    ''' Set True when any instance finishes its constructor and never reset in this class; being
    ''' shared, it reflects every instance built so far.
    ''' </summary>
    Friend Shared inicializado As Boolean = False

    ''' <summary>
    ''' Runs once before the first instance is created, so PaperSourceDic is filled before any
    ''' OnLoad reads it.
    ''' </summary>
    Shared Sub New()
        PaperSourceDic = New Dictionary(Of Core.eEscanerOrigenPapel, String) From {
            {Core.eEscanerOrigenPapel.ADF, ResourceKeys.ntnOpcionesDigitalizacion_ComboOrigenPapel_ADF},
            {Core.eEscanerOrigenPapel.ADF_DUPLEX, ResourceKeys.ntnOpcionesDigitalizacion_ComboOrigenPapel_ADF_DUPLEX},
            {Core.eEscanerOrigenPapel.Automatico, ResourceKeys.ntnOpcionesDigitalizacion_ComboOrigenPapel_Automatico},
            {Core.eEscanerOrigenPapel.CamaPlana, ResourceKeys.ntnOpcionesDigitalizacion_ComboOrigenPapel_CamaPlana},
            {Core.eEscanerOrigenPapel.CamaPlana_Manual, ResourceKeys.ntnOpcionesDigitalizacion_ComboOrigenPapel_CamaPlanaManual}
        }
    End Sub

    Sub New()
        ' Lists the same five sources and resource keys as PaperSourceDic; adding a source means
        ' adding it in both places.
        Me.ContentComboPaperSource = New List(Of AyudaEnumerado) From {
            New AyudaEnumerado() With {.ID = Core.eEscanerOrigenPapel.ADF, .TextoDescriptivo = LocalizeResources.GetString(ResourceKeys.ntnOpcionesDigitalizacion_ComboOrigenPapel_ADF)},
            New AyudaEnumerado() With {.ID = Core.eEscanerOrigenPapel.ADF_DUPLEX, .TextoDescriptivo = LocalizeResources.GetString(ResourceKeys.ntnOpcionesDigitalizacion_ComboOrigenPapel_ADF_DUPLEX)},
            New AyudaEnumerado() With {.ID = Core.eEscanerOrigenPapel.Automatico, .TextoDescriptivo = LocalizeResources.GetString(ResourceKeys.ntnOpcionesDigitalizacion_ComboOrigenPapel_Automatico)},
            New AyudaEnumerado() With {.ID = Core.eEscanerOrigenPapel.CamaPlana, .TextoDescriptivo = LocalizeResources.GetString(ResourceKeys.ntnOpcionesDigitalizacion_ComboOrigenPapel_CamaPlana)},
            New AyudaEnumerado() With {.ID = Core.eEscanerOrigenPapel.CamaPlana_Manual, .TextoDescriptivo = LocalizeResources.GetString(ResourceKeys.ntnOpcionesDigitalizacion_ComboOrigenPapel_CamaPlanaManual)}
            }

        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        ' False lists only the saved scanner plus the JPG entry, unless no scanner name is saved,
        ' in which case CargarCombos searches anyway. During construction the control has no
        ' parent yet, so ObtenerHandler yields IntPtr.Zero for that search.
        Me.CargarCombos(False) 'Configuracion
        ' Snapshot of the checkbox before the user changes anything; .Value throws if IsChecked is
        ' null.
        ValorProcesarScanSnapAutomaticoAnterior = chkProcesarScanSnapAutomatico.IsChecked.Value
        ' Must follow CargarCombos because it searches and appends to the ItemsSource that
        ' CargarCombos has just assigned.
        establecerValorInicialCombo()
        ' Writes the text directly instead of through the setter; the backing field still holds
        ' its initializer value 0 here.
        txtNumRetardo.Text = _numRetardoValue.ToString()
        Me.EstablecerVisibilidadRetardoEscaner()
        inicializado = True
        ' OnLoad needs the parent and its ActualWidth, which exist only once the control is
        ' loaded.
        AddHandler Loaded, AddressOf OnLoad
    End Sub
    ''' <summary>
    ''' Because AndAlso binds tighter than OrElse, the panel is hidden when the lamp is off, or the
    ''' source is neither CamaPlana nor Automatico, or the configuration-window box is checked.
    ''' Example: lamp on, source ADF, box unchecked gives Hidden; lamp on, source CamaPlana, box
    ''' unchecked gives Visible. Hidden keeps the panel's layout space.
    ''' </summary>
    Private Sub EstablecerVisibilidadRetardoEscaner()
        If Not pnlRetardoEscanerCamaPlana Is Nothing Then
            If Core.Configuracion.Configuracion.GetEscanerLampara() = Core.eEscanerLampara.Apagada OrElse _
                ComboOrigenPapel.SelectedValue <> Core.eEscanerOrigenPapel.CamaPlana AndAlso _
               ComboOrigenPapel.SelectedValue <> Core.eEscanerOrigenPapel.Automatico OrElse chkMostrarVentanConfiguracionEscaner.IsChecked Then
                pnlRetardoEscanerCamaPlana.Visibility = Windows.Visibility.Hidden
            Else
                pnlRetardoEscanerCamaPlana.Visibility = Windows.Visibility.Visible
            End If
        End If

    End Sub
    'La labels se quedan fijastes de acuerdo al valor de su padre, asi que permitimos que se ajuste a 500 siendo el máximo
    Private Sub OnLoad(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' The upper box gets 60% of the parent DockPanel's width, and the lower box 1.5 times
        ' that: a 600-wide parent gives 360 and 540, and a 1000-wide one gives 500 and 750.
        ' DirectCast throws if the parent is not a DockPanel.
        Dim tamaño As Double = DirectCast(Me.Parent, DockPanel).ActualWidth * 0.6
        If tamaño > 500 Then tamaño = 500
        vbsuperior.Width = tamaño
        vbInferior.Width = tamaño + tamaño * 0.5

        ' Loaded can fire more than once, so each load rebinds and relabels the sources in the
        ' language active at that time.
        ComboOrigenPapel.ItemsSource = ContentComboPaperSource

        For Each itmOrigenPapel In ContentComboPaperSource
            itmOrigenPapel.TextoDescriptivo = LocalizeResources.GetString(PaperSourceDic(itmOrigenPapel.ID))
        Next

    End Sub

    ''' <summary>
    ''' The dialog offers only Yes and No, and any answer other than No calls Reload on the shared
    ''' OpcionesDigitalizacion instance.
    ''' </summary>
    Private Sub CancelarCambios_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        If MsgBox(LocalizeResources.GetString(ResourceKeys.ntnOpcionesDigitalizacion_CancelarCambios_Click_MsgBoxEstaUsted) & _
                CChar(vbCr) & LocalizeResources.GetString(ResourceKeys.ntnOpcionesDigitalizacion_CancelarCambios_Click_MsgBoxSeRestableceran), _
                  MsgBoxStyle.Question + MsgBoxStyle.YesNo, LocalizeResources.GetString(ResourceKeys.ntnOpcionesDigitalizacion_CancelarCambios_Click_MsgBoxDeseaContinuar)) <> MsgBoxResult.No Then
            OpcionesDigitalizacion.Default.Reload()
        End If
    End Sub

    ''' <summary>
    ''' Shared and Friend so other code can read the checkbox state captured when the latest
    ''' instance was constructed.
    ''' </summary>
    Friend Shared ValorProcesarScanSnapAutomaticoAnterior As Boolean
    ''' <summary>
    ''' Set by every handled scanner selection change and consumed by tbNombre_LostKeyboardFocus,
    ''' which then writes the selected value as the scanner name.
    ''' </summary>
    Dim ChapuEscribirNombreEscaner As Boolean = False
    ''' <summary>
    ''' Starts True. While it is True, the next cmbListaScaner SelectionChanged only clears it and
    ''' returns, so startup selection does not call into Core; establecerValorInicialCombo raises it
    ''' again around its own selection.
    ''' </summary>
    Private Property flagCreandoPantalla As Boolean = True
    ''' <summary>
    ''' Handles a scanner choice in three ways, matching the ValorScanner values that CargarCombos
    ''' builds: the "OrigenJPG" entry, any value starting with SCANSNAP, and any other name, which
    ''' Core resolves.
    ''' </summary>
    Private Sub cmbListaScaner_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
        If flagCreandoPantalla Then
            flagCreandoPantalla = False
            e.Handled = True
            Exit Sub
        End If

        ChapuEscribirNombreEscaner = True
        Dim val As String = CType(CType(sender, System.Windows.Controls.ComboBox).SelectedValue, String)
        If Not IsNothing(val) Then
            If val.ToUpper = "ORIGENJPG" Then
                Dim identidad As New Core.ntnIdentidad
                ' The JPG source is stored under its localized display name, not under the
                ' "OrigenJPG" value.
                Dim jpegName As String = LocalizeResources.GetString(ResourceKeys.ntnOpcionesDigitalizacion_OrigenJpgStrings)
                identidad.Configuracion.EscanerNombre = jpegName
                ComboOrigenPapel.SelectedValue = Core.eEscanerOrigenPapel.Automatico
                If Not pnlRetardoEscanerCamaPlana Is Nothing Then
                    pnlRetardoEscanerCamaPlana.Visibility = Windows.Visibility.Hidden
                End If
            ElseIf val.Length >= 8 AndAlso val.Substring(0, 8).ToUpper = "SCANSNAP" Then
                Dim identidad As New Core.ntnIdentidad
                identidad.Configuracion.EscanerNombre = val
                ComboOrigenPapel.SelectedValue = Core.eEscanerOrigenPapel.Automatico
                ' ScanSnap sources also switch off automatic processing.
                chkProcesarScanSnapAutomatico.IsChecked = False
                If Not pnlRetardoEscanerCamaPlana Is Nothing Then
                    pnlRetardoEscanerCamaPlana.Visibility = Windows.Visibility.Hidden
                End If
            Else
                Try
                    Dim identidad As New Core.ntnIdentidad
                    Dim resultado As New Core.Resultado
                    ' Passes the hosting window's handle to Core before selecting, or IntPtr.Zero
                    ' when there is no window.
                    identidad.Configuracion.HandlerVentana = ObtenerHandler()
                    resultado = identidad.Configuracion.EscanerSeleccionarPorNombre(val)
                    If resultado.Codigo = Core.EResultado.OK Then
                        ' Core may report a name different from the one chosen, and the combo is
                        ' moved to that reported name; setting SelectedValue to a different value
                        ' raises this handler again.
                        If identidad.Configuracion.EscanerNombre.ToUpper = LocalizeResources.GetString(ResourceKeys.ntnOpcionesDigitalizacion_OrigenJpgStrings) Then
                            Me.cmbListaScaner.SelectedValue = LocalizeResources.GetString(ResourceKeys.ntnOpcionesDigitalizacion_OrigenJpgStrings)
                        Else
                            Me.cmbListaScaner.SelectedValue = identidad.Configuracion.EscanerNombre
                        End If
                        ComboOrigenPapel.SelectedValue = Core.eEscanerOrigenPapel.Automatico
                        EstablecerVisibilidadRetardoEscaner()
                    Else
                        MsgBox(resultado.Texto)
                        ' Falling back to "OrigenJPG" re-enters this handler and takes the JPG
                        ' branch, which stores the JPG source as the scanner.
                        Me.cmbListaScaner.SelectedValue = "OrigenJPG"
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message)
                    Me.cmbListaScaner.SelectedValue = "OrigenJPG"
                End Try
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the pending scanner name once per selection change, when tbNombre loses keyboard
    ''' focus; the flag is cleared after writing, so later focus changes do nothing.
    ''' </summary>
    Private Sub tbNombre_LostKeyboardFocus(sender As Object, e As System.Windows.Input.KeyboardFocusChangedEventArgs)
        Try
            If Me.ChapuEscribirNombreEscaner = True Then
                Dim identidad As New Core.ntnIdentidad
                Dim resultado As New Core.Resultado
                identidad.Configuracion.EscanerNombre = Me.cmbListaScaner.SelectedValue
                Me.ChapuEscribirNombreEscaner = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnConfigurarEscaner_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim identidad As New Core.ntnIdentidad
        Dim resultado As New Core.Resultado
        ' The handle is obtained before the Try, so Core receives it even if the configurator call
        ' throws.
        identidad.Configuracion.HandlerVentana = ObtenerHandler()
        Try
            resultado = identidad.Configuracion.EscanerAbrirConfigurador()
            If resultado.Codigo <> Core.EResultado.OK Then
                MsgBox(LocalizeResources.GetString(ResourceKeys.ntnOpcionesDigitalizacion_btnConfigurarEscaner_Click_MsgBoxNoseHaPodido))
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Normalises the selection to the "OrigenJPG" value when the combo's upper-cased text equals
    ''' the localized JPG name as returned by the resources.
    ''' </summary>
    Private Sub UserControl_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim jpegName As String = LocalizeResources.GetString(ResourceKeys.ntnOpcionesDigitalizacion_OrigenJpgStrings)
        If Me.cmbListaScaner.Text.ToUpper = jpegName Then
            Me.cmbListaScaner.SelectedValue = "OrigenJPG"
        End If
    End Sub


    Private Sub Reload_Click(sender As Object, e As RoutedEventArgs)
        Me.CargarCombos(True)
    End Sub

    ''' <summary>
    ''' Rebuilds the scanner list while the combo is emptied, disabled and showing a wait cursor. On
    ''' an exception, the message is shown and the combo stays disabled with no items; the cursor is
    ''' reset in either case.
    ''' </summary>
    Private Sub CargarCombos(buscarEscaneresEnLinea As Boolean)
        Try
            Me.cmbListaScaner.ItemsSource = Nothing
            Me.cmbListaScaner.IsEnabled = False
            Me.Cursor = Cursors.Wait

            Dim escanerNombre As String = Lorvivex.DigiIdentidad.Core.Configuracion.Configuracion.GetEscanerNombre()
            ' With no saved scanner there is nothing to list offline, so the search is forced even
            ' when the caller passed False.
            If String.IsNullOrEmpty(escanerNombre) Then buscarEscaneresEnLinea = True

            Dim listScanner As New List(Of String)
            Dim colScanner As New System.Collections.ObjectModel.ObservableCollection(Of ItemComboScanner)

            If buscarEscaneresEnLinea Then
                Dim config As New Core.Config()
                config.HandlerVentana = Me.ObtenerHandler()
                ' Core.Config queries the available scanners, and each entry uses the same string
                ' as its name and value.
                listScanner.AddRange(config.ObtenerListaEscaneres())
                listScanner.ForEach(Sub(s)
                                        colScanner.Add(New ItemComboScanner With {.NombreEscanner = s, .ValorScanner = s})
                                    End Sub)
            Else
                colScanner.Add(New ItemComboScanner With {.NombreEscanner = escanerNombre, .ValorScanner = escanerNombre})
            End If
            ' The JPG entry is always appended last. Its value stays "OrigenJPG" while its display
            ' name follows the language, and TraducirOrigenJPG updates it later.
            colScanner.Add(New ItemComboScanner With {.NombreEscanner = LocalizeResources.GetString(ResourceKeys.ntnOpcionesDigitalizacion_OrigenJpgStrings), .ValorScanner = "OrigenJPG"})

            Me.cmbListaScaner.ItemsSource = colScanner
            Me.cmbListaScaner.IsEnabled = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Me.Cursor = Cursors.Arrow
    End Sub


    ''' <summary>
    ''' Returns the native handle of the window containing this control, or IntPtr.Zero when the
    ''' control is in no window. WindowInteropHelper also reports zero if that window's native
    ''' handle has not been created yet.
    ''' </summary>
    Private Function ObtenerHandler() As IntPtr
        Dim Ventana As Window
        Ventana = Window.GetWindow(Me)
        If IsNothing(Ventana) Then
            Return IntPtr.Zero
        Else
            Return New System.Windows.Interop.WindowInteropHelper(Ventana).Handle
        End If
    End Function


    ''' <summary>
    ''' Renames the JPG entry to the current language in place, leaving its "OrigenJPG" value
    ''' untouched so selection by value keeps working. The loop casts each item to ItemComboScanner,
    ''' which matches the lists built by CargarCombos and establecerValorInicialCombo.
    ''' </summary>
    Public Sub TraducirOrigenJPG()
        Dim Choices As ItemCollection = Me.cmbListaScaner.Items()
        Dim item As ItemComboScanner = Nothing
        For Each item In Choices
            If Not String.IsNullOrEmpty(item.ValorScanner) AndAlso item.ValorScanner.ToUpper = "ORIGENJPG" Then
                Dim jpegName As String = LocalizeResources.GetString(ResourceKeys.ntnOpcionesDigitalizacion_OrigenJpgStrings)
                If item.NombreEscanner <> jpegName Then
                    item.NombreEscanner = jpegName

                    ' When the renamed entry is the selected one, clearing and restoring SelectedItem
                    ' makes the combo redraw it; both changes raise cmbListaScaner_SelectionChanged.
                    If Me.cmbListaScaner.SelectedItem Is item Then
                        Me.cmbListaScaner.SelectedItem = Nothing
                        Me.cmbListaScaner.SelectedItem = item
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Selects the saved scanner. With an empty saved name, nothing is selected; if several entries
    ''' share the value, the last one found is used.
    ''' </summary>
    Private Sub establecerValorInicialCombo()
        Dim escanerNombre As String = Lorvivex.DigiIdentidad.Core.Configuracion.Configuracion.GetEscanerNombre
        Dim Choices As ItemCollection = Me.cmbListaScaner.Items()
        Dim Encontrado As Boolean = False
        Dim item As ItemComboScanner = Nothing
        If Not String.IsNullOrEmpty(escanerNombre) Then
            For Each it As Object In Choices
                If DirectCast(it, ItemComboScanner).ValorScanner = escanerNombre Then
                    Encontrado = True
                    item = DirectCast(it, ItemComboScanner)
                End If
            Next


            If Encontrado Then
                ' Raising the flag makes the handler ignore this selection, so startup neither
                ' re-runs Core's scanner selection nor sets ChapuEscribirNombreEscaner.
                flagCreandoPantalla = True
                Me.cmbListaScaner.SelectedValue = item.ValorScanner
                flagCreandoPantalla = False
            Else
                ' A saved scanner missing from the list, for example one absent from an online
                ' search, is appended and selected so the setting stays visible. This selection is
                ' not wrapped in the flag, so it reaches the handler unless flagCreandoPantalla is
                ' still True from construction.
                Dim elem As New ItemComboScanner With {.NombreEscanner = escanerNombre, .ValorScanner = escanerNombre}
                DirectCast(Me.cmbListaScaner.ItemsSource, ObservableCollection(Of ItemComboScanner)).Add(elem)
                Me.cmbListaScaner.SelectedItem = elem
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shows the hint label only while the pointer is over the cancel button.
    ''' </summary>
    Private Sub btnCancelCambios_MouseEnter(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs)
        lblCancelarCambios.Visibility = Windows.Visibility.Visible
    End Sub

    Private Sub btnCancelCambios_MouseLeave(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs)
        lblCancelarCambios.Visibility = Windows.Visibility.Hidden
    End Sub

    Private Sub ComboOrigenPapel_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Writes the setting only when the ID differs, so re-selecting the stored source assigns
        ' nothing; SelectedItem is read late-bound for its ID.
        If OpcionesDigitalizacion.Default.OrigenPapel <> ComboOrigenPapel.SelectedItem.ID Then OpcionesDigitalizacion.Default.OrigenPapel = ComboOrigenPapel.SelectedItem.ID
        EstablecerVisibilidadRetardoEscaner()
    End Sub

    ''' <summary>
    ''' Both checkbox states feed the hide condition in EstablecerVisibilidadRetardoEscaner, so
    ''' every change recomputes it.
    ''' </summary>
    Private Sub chkMostrarVentanConfiguracionEscaner_Checked(sender As Object, e As RoutedEventArgs) Handles chkMostrarVentanConfiguracionEscaner.Checked
        EstablecerVisibilidadRetardoEscaner()
    End Sub

    Private Sub chkMostrarVentanConfiguracionEscaner_Unchecked(sender As Object, e As RoutedEventArgs) Handles chkMostrarVentanConfiguracionEscaner.Unchecked
        EstablecerVisibilidadRetardoEscaner()
    End Sub

    ''' <summary>
    ''' Applies the single-sided option to the main window, which must be of type Main. Checking
    ''' hides every reverse-side tool. The viewer switches to front-only and SoloAnverso is saved
    ''' only when neither photo nor signature output is enabled; otherwise the viewer mode and saved
    ''' setting stay unchanged.
    ''' </summary>
    Private Sub chkUnaSolaCara_Click(sender As Object, e As RoutedEventArgs) Handles chkUnaSolaCara.Click
        Dim MainWin As Main = Application.Current.MainWindow
        If chkUnaSolaCara.IsChecked = True Then
            MainWin.BtnVerReverso.Visibility = Windows.Visibility.Collapsed
            MainWin.BtnRotateReverso.Visibility = Windows.Visibility.Collapsed
            MainWin.BtnRotateAmbasCarasSplit2.Visibility = Windows.Visibility.Collapsed
            MainWin.BtnEliminarArea_Reverso.Visibility = Windows.Visibility.Collapsed
            MainWin.BtnCropREverso.Visibility = Windows.Visibility.Collapsed
            If OpcionesFormatoSalida.Default.ObtenerFoto = False AndAlso OpcionesFormatoSalida.Default.ObtenerFirma = False Then
                MainWin.VisorDNI.MostrarSoloVisor1()
                MainWin.BtnVerAnverso.IsChecked = True
                MainWin.BtnVerDosCaras.Visibility = Windows.Visibility.Collapsed
                OpcionesGeneral.Default.CaraAMostrar = Core.NtnCarasAMostar.SoloAnverso
                OpcionesGeneral.Default.Save()
            End If
        Else
            ' Unchecking restores the reverse-side tools, shows both viewers with photos
            ' refreshed, and always saves AmbasCaras.
            MainWin.BtnVerReverso.Visibility = Windows.Visibility.Visible
            MainWin.BtnRotateReverso.Visibility = Windows.Visibility.Visible
            MainWin.BtnRotateAmbasCarasSplit2.Visibility = Windows.Visibility.Visible
            MainWin.BtnEliminarArea_Reverso.Visibility = Windows.Visibility.Visible
            MainWin.BtnCropREverso.Visibility = Windows.Visibility.Visible

            MainWin.VisorDNI.MostrarAmbosVisores()
            MainWin.BtnVerDosCaras.Visibility = Windows.Visibility.Visible
            MainWin.BtnVerDosCaras.IsChecked = True
            MainWin.VisorDNI.MostrarFotos(MainWin.VisorDNI.VerFotoYFirma, True)
            OpcionesGeneral.Default.CaraAMostrar = Core.NtnCarasAMostar.AmbasCaras
            OpcionesGeneral.Default.Save()
        End If
    End Sub

    ''' <summary>
    ''' Backing value of the delay counter, kept within 0–999 by the setter and by
    ''' txtNumRetardo_TextChanged.
    ''' </summary>
    Private _numRetardoValue As Integer = 0
    Public Property NumRetardoValue As Integer
        Get
            Return _numRetardoValue
        End Get
        Set(ByVal value As Integer)
            ' Out-of-range values are dropped without error, leaving both value and text
            ' unchanged; writing the text raises txtNumRetardo_TextChanged, which accepts it.
            If value >= 0 AndAlso value <= 999 Then
                _numRetardoValue = value
                txtNumRetardo.Text = value.ToString
            End If
        End Set
    End Property

    ''' <summary>
    ''' The counter buttons stop at 999 and 0, so the setter never receives a value it would reject
    ''' from them.
    ''' </summary>
    Private Sub cmdUpRetardo_Click(sender As Object, e As RoutedEventArgs)
        If Me.NumRetardoValue < 999 Then
            Me.NumRetardoValue += 1
        End If
    End Sub

    Private Sub cmdDownRetardo_Click(sender As Object, e As RoutedEventArgs)
        If Me.NumRetardoValue > 0 Then
            Me.NumRetardoValue -= 1
        End If
    End Sub

    Private Sub txtNumRetardo_TextChanged(sender As Object, e As TextChangedEventArgs)
        Dim result As Integer

        ' AndAlso binds tighter than OrElse. Text "1500" or "-5" parses but is out of range, so
        ' the text is reset to the previous value. For "42", the second TryParse stores 42
        ' directly in the field and returns True, so nothing is reset. For "abc" or empty text,
        ' that TryParse writes 0 into the field and returns False, so the text becomes "0". Each
        ' reset raises this handler once more with valid text.
        If Int32.TryParse(Me.txtNumRetardo.Text, result) AndAlso (Int32.Parse(Me.txtNumRetardo.Text) < 0 OrElse Int32.Parse(Me.txtNumRetardo.Text) > 999) OrElse Not Int32.TryParse(Me.txtNumRetardo.Text, Me._numRetardoValue) Then
            Me.txtNumRetardo.Text = Me._numRetardoValue.ToString()
        End If
    End Sub

End Class
