' Shows one loaded acuse as an editable WPF form and writes the user's edits back into it.
' Painting clears panelDeChecks and rebuilds it: one DockPanel per visible Fila, one per loose
' CasillaAislada, and an optional barcode label and TextBox at the very end. CargarAcuse then
' links each CheckBox to its Casilla through the Tag and copies marks, barcode, site, notifier and
' dates into the controls. While this happens the Cargando flag (or Descargando when clearing)
' makes the change handlers return early. Every accepted edit updates the acuse and then calls
' RealizarValidacion, which enables or disables the inputs and shows the validation result.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports Lorvivex.DigiIdentidad.OMR
Imports Lorvivex.DigiIdentidad.OMR.Acuses


Public Class UsrCtrlAcuseRecibos
    Private _confAcrController As New ConfiguracionDigiIdentidadAcuseRecibo
    ''' <summary>
    ''' The single piece of shared state: Nothing means no acuse is shown. Every handler checks it
    ''' before touching the model.
    ''' </summary>
    Private _acuseCargado As Acuses.AcuseRecibo
    Private Property acuseCargado() As AcuseRecibo
        Get
            Return _acuseCargado
        End Get
        Set(ByVal value As AcuseRecibo)
            _acuseCargado = value

        End Set
    End Property


    Private _OMR As New Acuses.OMR
    Private Property OMR() As Lorvivex.DigiIdentidad.OMR.Acuses.OMR
        Get
            Return _OMR
        End Get
        Set(ByVal value As Lorvivex.DigiIdentidad.OMR.Acuses.OMR)
            _OMR = value
        End Set
    End Property

    ''' <summary>
    ''' Supplies the site list and the notifier list for a given site name.
    ''' </summary>
    Private _acuseReciboHelper As New AcuseReciboHelper
    ''' <summary>
    ''' The acuse is stored before the controls are built and painted. Boxes created here get no
    ''' Tag, so ProcesarMarca ignores clicks on them until CargarAcuse assigns their Casilla.
    ''' </summary>
    Public Sub New(ByVal acuse As Acuses.AcuseRecibo)


        acuseCargado = acuse
        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Painting needs the named XAML controls, so it can only run after InitializeComponent.
        ' With a Nothing acuse the control is hidden and validation disables every input.
        Me.pintarAcuseActual()
        RealizarValidacion()

    End Sub

#Region "Pintado de Modelos"
    ''' <summary>
    ''' Rebuilds the whole check area from acuseCargado and refills the result, site and notifier
    ''' combos. Callers that need ticks, Tags and colours must follow this with the wiring done in
    ''' CargarAcuse.
    ''' </summary>
    Private Sub pintarAcuseActual()
        Dim modeloActual As ModeloCasillas


        ' The configuration is reloaded on every repaint, not cached once.
        _confAcrController.Load()


        ' Agregar el formulario borrando lo que hubiese anteriormente
        panelDeChecks.Children.Clear()


        ' The panel is cleared before this test, so painting with no acuse leaves an empty, hidden
        ' form.
        If acuseCargado Is Nothing Then
            Me.Visibility = Windows.Visibility.Hidden
            Return
        Else
            Me.Visibility = Windows.Visibility.Visible
        End If

        modeloActual = acuseCargado.Casillas

        tituloModelo.Content = acuseCargado.Name

        For Each filaModelo As Fila In modeloActual.Filas
            pintarFila(filaModelo)
        Next

        ' A loose box gets a DockPanel tagged with the CasillaAislada, with the CheckBox at child
        ' 0 and the label at child 1. CargarAcuse reads child 0 directly and relies on this
        ' layout.
        For Each casillaSuelta As Acuses.CasillaAislada In acuseCargado.Casillas.CasillasSueltas
            ' Crear el espacio contenedor (DockPanel)
            Dim filaContenedor As New DockPanel
            ' añadir tag a la fila
            filaContenedor.Tag = casillaSuelta
            filaContenedor.Margin = New Thickness(3)
            ' With LastChildFill the label, added last, takes the remaining width of the row.
            filaContenedor.LastChildFill = True

            ' Crear las casillas
            ' Para la columna izquierda


            Dim cIzq As New CheckBox

            AddHandler cIzq.Checked, AddressOf checkBoxMarcado
            AddHandler cIzq.Unchecked, AddressOf checkBoxDesMarcado

            ' Establecer el dock
            DockPanel.SetDock(cIzq, Dock.Left)

            ' Aregarlo al contenedor principal
            filaContenedor.Children.Add(cIzq)


            ' Crear la etiqueta
            Dim etiqueta As New Label
            etiqueta.Content = casillaSuelta.Etiqueta

            ' Establecer el dock
            DockPanel.SetDock(etiqueta, Dock.Left)

            ' Aregarlo al contenedor principal
            filaContenedor.Children.Add(etiqueta)


            ' Aregarlo al contenedor principal
            panelDeChecks.Children.Add(filaContenedor)
        Next


        ' The barcode controls are appended after all rows so that the TextBox is the last child.
        ' LimpiarCodigoDeBarras and CargarAcuse look for it there.
        pintarCodigoDeBarras()


        ' RealizarValidacion selects the result with SelectedValue, which is matched against each
        ' item's TipoCasilla through SelectedValuePath.
        cmbResultado.ItemsSource = acuseCargado.DevolverCasillasResultados()
        cmbResultado.DisplayMemberPath = "Etiqueta"
        cmbResultado.SelectedValuePath = "TipoCasilla"

        ' Cargar Sedes y notificadores
        Dim sedes As List(Of String) = _acuseReciboHelper.CargadorSedes.CargarSedes

        cmbSedes.ItemsSource = sedes
        ' Setting Text rather than SelectedItem also shows a site name that is not in the loaded
        ' list.
        cmbSedes.Text = acuseCargado.Sede
        lblValidacion.Text = String.Empty

        ' The notifier choices depend on the site, so they are loaded for the acuse's current
        ' Sede.
        Dim notificadores As List(Of String) = _acuseReciboHelper.CargadorNotificadores.CargarNotificadoresPorNombreSede(acuseCargado.Sede)
        cmbNotificadores.ItemsSource = notificadores
        cmbNotificadores.Text = acuseCargado.Notificador

    End Sub


    'EXP-09001_3_1
    Private Sub pintarFila(ByVal filaCasillas As Fila)
        ' A row whose two boxes are both No_definida gets no panel at all, so later loops over
        ' panelDeChecks never see it.
        If filaCasillas.CasillaIzqda.TipoCasilla = CasillaTypeEnum.No_definida And filaCasillas.CasillaDcha.TipoCasilla = CasillaTypeEnum.No_definida Then
            ' no mostrar esta fila 
        Else
            ' Crear el espacio contenedor (DockPanel)
            Dim filaContenedor As New DockPanel
            ' añadir tag a la fila
            filaContenedor.Tag = filaCasillas
            filaContenedor.Margin = New Thickness(3)
            filaContenedor.LastChildFill = True


            ' Crear las casillas
            ' Para la columna izquierda


            If Not filaCasillas.CasillaIzqda.TipoCasilla = CasillaTypeEnum.No_definida Then


                ' Child order is fixed: index 0 holds the left box or a blank, index 1 the right
                ' box or a blank, and index 2 the label. CargarAcuse and DescargarDocumento find
                ' boxes by these indexes.
                Dim cIzq As New CheckBox

                AddHandler cIzq.Checked, AddressOf checkBoxMarcado
                AddHandler cIzq.Unchecked, AddressOf checkBoxDesMarcado

                ' Establecer el dock
                DockPanel.SetDock(cIzq, Dock.Left)

                ' Aregarlo al contenedor principal
                filaContenedor.Children.Add(cIzq)


            Else
                ' The empty Border keeps the right box at index 1 when the left box is undefined.
                ' The TryCast at index 0 then gives Nothing instead of a wrong box.
                Dim blank As New Border
                ' Establecer el dock
                DockPanel.SetDock(blank, Dock.Left)

                ' Aregarlo al contenedor principal
                filaContenedor.Children.Add(blank)
            End If
            If Not filaCasillas.CasillaDcha.TipoCasilla = CasillaTypeEnum.No_definida Then

                ' Para la columna derecha
                Dim cDcha As New CheckBox

                AddHandler cDcha.Checked, AddressOf checkBoxMarcado
                AddHandler cDcha.Unchecked, AddressOf checkBoxDesMarcado

                ' Establecer el dock
                DockPanel.SetDock(cDcha, Dock.Right)

                ' Aregarlo al contenedor principal
                filaContenedor.Children.Add(cDcha)

            Else
                Dim blank As New Border
                ' Establecer el dock
                DockPanel.SetDock(blank, Dock.Left)

                ' Aregarlo al contenedor principal
                filaContenedor.Children.Add(blank)
            End If
            ' Crear la etiqueta
            Dim etiqueta As New Label
            ' The row text comes from the Fila itself, not from either box.
            etiqueta.Content = filaCasillas.GetEtiqueta

            ' Aregarlo al contenedor principal
            filaContenedor.Children.Add(etiqueta)
            ' Aregarlo al contenedor principal
            panelDeChecks.Children.Add(filaContenedor)
        End If

    End Sub

    ''' <summary>
    ''' Adds a title label and the barcode TextBox only when the acuse expects at least one barcode
    ''' type. Each text change goes through CambioCodigoBarras.
    ''' </summary>
    Private Sub pintarCodigoDeBarras()
        If Not acuseCargado Is Nothing Then

            If acuseCargado.CodigoBarras.TiposEsperados.Count = 0 Then
                Return
            End If


            ' Añadir etiqueta de titulo para el modo impreso
            Dim etiquetaTituloCodigoBarras As New Label
            etiquetaTituloCodigoBarras.Content = Localization.LocalizeResources.GetString(ResourceKeys.CodeBar)

            panelDeChecks.Children.Add(etiquetaTituloCodigoBarras)
            Dim txtCodigoBarras As New TextBox
            AddHandler txtCodigoBarras.TextChanged, AddressOf CambioCodigoBarras
            ' añadir campo de texto para código de barras

            ' Aregarlo al contenedor principal
            panelDeChecks.Children.Add(txtCodigoBarras)


        End If
    End Sub

    ''' <summary>
    ''' Empties the barcode TextBox under the same condition that created it.
    ''' </summary>
    Private Sub LimpiarCodigoDeBarras()
        If Not acuseCargado Is Nothing Then

            If acuseCargado.CodigoBarras.TiposEsperados.Count = 0 Then
                Return
            End If


            ' This depends on the barcode TextBox being the last child, as placed by
            ' pintarAcuseActual.
            Dim txbCodeBar As TextBox = DirectCast(panelDeChecks.Children(panelDeChecks.Children.Count - 1), TextBox)
            txbCodeBar.Text = String.Empty
        End If
    End Sub
#End Region

    ''' <summary>
    ''' While True, box and text events raised by filling the form are not written back to the
    ''' acuse.
    ''' </summary>
    Private Property Cargando As Boolean = False

    ''' <summary>
    ''' Repaints the form for a new acuse and then fills the controls from the model's state.
    ''' Cargando stays True the whole time, so programmatic ticks do not call ProcesarMarca.
    ''' </summary>
    Public Sub CargarAcuse(acuseRecibo As Acuses.AcuseRecibo)
        Try
            ' Evitar que se generen eventos al cargar
            Cargando = True

            ' Cargar la referencia al acuse
            acuseCargado = acuseRecibo

            Me.pintarAcuseActual()


            ' This pass is the only place a CheckBox gets its Casilla as Tag. ProcesarMarca needs
            ' that Tag to act.
            For Each control As Object In panelDeChecks.Children
                If control.GetType Is GetType(DockPanel) Then
                    Dim panelFila As DockPanel = DirectCast(control, DockPanel)
                    Dim dicCkChBoxCasilla As New List(Of KeyValuePair(Of CheckBox, Casilla))
                    ' Exact type tests are used here, so a Tag of a type derived from Fila or
                    ' CasillaAislada would match neither branch.
                    If panelFila.Tag.GetType Is GetType(Fila) Then
                        Dim filaTag As Fila = panelFila.Tag
                        Dim chbIzqda As CheckBox = TryCast(panelFila.Children(0), CheckBox)
                        If Not chbIzqda Is Nothing Then
                            chbIzqda.Tag = filaTag.CasillaIzqda

                            dicCkChBoxCasilla.Add(New KeyValuePair(Of CheckBox, Casilla)(chbIzqda, filaTag.CasillaIzqda))
                        End If
                        ' Index 1 is the right box, or a blank Border when that box is undefined.
                        ' In that case TryCast gives Nothing and the box is skipped.
                        Dim chbDcha As CheckBox = TryCast(panelFila.Children(1), CheckBox)
                        If Not chbDcha Is Nothing Then
                            chbDcha.Tag = filaTag.CasillaDcha
                            dicCkChBoxCasilla.Add(New KeyValuePair(Of CheckBox, Casilla)(chbDcha, filaTag.CasillaDcha))
                        End If
                    ElseIf panelFila.Tag.GetType Is GetType(CasillaAislada) Then
                        Dim casillaTag As Object = panelFila.Tag

                        ' In a loose-box panel, child 0 is always the CheckBox created in
                        ' pintarAcuseActual.
                        Dim chbAislada As CheckBox = panelFila.Children(0)
                        chbAislada.Tag = casillaTag
                        dicCkChBoxCasilla.Add(New KeyValuePair(Of CheckBox, Casilla)(chbAislada, casillaTag))

                    End If

                    For Each kvCvCasilla As KeyValuePair(Of CheckBox, Casilla) In dicCkChBoxCasilla
                        ' The OMR state sets the colour and the tick. For example, Dudosa gives a
                        ' yellow, unticked box that the user must confirm, and any other state
                        ' leaves the box as painted.
                        Select Case kvCvCasilla.Value.EstadoMarca
                            Case EstadoMarcaEnum.Marcada
                                kvCvCasilla.Key.Background = Brushes.GreenYellow
                                kvCvCasilla.Key.IsChecked = True
                            Case EstadoMarcaEnum.Dudosa
                                kvCvCasilla.Key.Background = Brushes.Yellow
                                kvCvCasilla.Key.IsChecked = False
                            Case EstadoMarcaEnum.NoMarcada
                                kvCvCasilla.Key.Background = Brushes.White
                                kvCvCasilla.Key.IsChecked = False
                            Case Else

                        End Select
                    Next


                End If

            Next

            ' TryCast gives Nothing when the acuse expects no barcode, because the last child is
            ' then a row panel.
            Dim tb As TextBox = TryCast(panelDeChecks.Children(panelDeChecks.Children.Count - 1), TextBox)
            If tb Is Nothing Then
            ElseIf acuseRecibo.CodigoBarras.TipoDetectado = GdPicture9.Barcode1DReaderType.BarcodeNONE Then

                tb.Text = String.Empty
            Else
                If String.IsNullOrEmpty(acuseRecibo.CodigoBarras.Valor) Then

                    tb.Text = String.Empty

                Else
                    tb.Text = acuseRecibo.CodigoBarras.Valor
                End If

            End If


            ' An empty Sede keeps the text painted by pintarAcuseActual.
            If Not String.IsNullOrEmpty(acuseRecibo.Sede) Then
                cmbSedes.Text = acuseRecibo.Sede
            End If

            ' The notifier list is reloaded for the new site before its name is shown.
            Dim notificadores As List(Of String) = _acuseReciboHelper.CargadorNotificadores.CargarNotificadoresPorNombreSede(acuseRecibo.Sede)
            cmbNotificadores.ItemsSource = notificadores
            If Not String.IsNullOrEmpty(acuseRecibo.Notificador) Then

                cmbNotificadores.Text = acuseRecibo.Notificador
            End If

            ' Empty date fields are shown when the acuse has no result date or no scan date.
            If Not IsNothing(acuseRecibo.FechaResultado) Then
                FechaNotificacion.Text = acuseRecibo.FechaResultado.Value
            Else
                FechaNotificacion.Text = String.Empty
            End If
            If Not IsNothing(acuseRecibo.FechaEscaneo) Then
                FechaEscaneo.Text = acuseRecibo.FechaEscaneo.Value
            Else
                FechaEscaneo.Text = String.Empty
            End If

            RealizarValidacion()
            ' Permitir los eventos de cargao
            Cargando = False
        Catch ex As Exception
            Cargando = False
            SimpleLog.Log(ex.Message, False)
            SimpleLog.Log(ex.ToString, False)
            MsgBox("Error al cargar el acuse de recibo." & Environment.NewLine & "Verifique que ha seleccionado bien el tipo de acuse.")
        End Try

    End Sub

    ''' <summary>
    ''' While True, edits raised by clearing the form are not written to the acuse being released.
    ''' </summary>
    Private Property Descargando As Boolean = False
    ''' <summary>
    ''' Clears the form and releases the acuse, then revalidates so that every input ends up
    ''' disabled.
    ''' </summary>
    Public Sub DescargarDocumento()
        ' Evitar que se generen eventos al descargar
        Descargando = True

        ' si el acuse cargado no es nulo, vaciar el contenido de las casillas
        If Not acuseCargado Is Nothing Then
            Dim casillasAcuse As ModeloCasillas = acuseCargado.Casillas


            ' Recorremos todas las casillas marcadas y las desmarca  
            For Each control As Object In panelDeChecks.Children

                ' Only panels tagged with a Fila are reset here. Each box loses its Tag, so later
                ' clicks on it are ignored until CargarAcuse runs again.
                If control.GetType = GetType(DockPanel) Then
                    If DirectCast(control, DockPanel).Tag.GetType = GetType(Fila) Then
                        Dim cIzq As CheckBox = TryCast(control.Children(0), CheckBox)
                        If Not cIzq Is Nothing Then
                            cIzq.Tag = Nothing
                            cIzq.IsChecked = False
                        End If
                        Dim cDcha As CheckBox = TryCast(control.Children(1), CheckBox)
                        If Not cDcha Is Nothing Then
                            cDcha.Tag = Nothing
                            cDcha.IsChecked = False
                        End If
                    End If
                End If
            Next

            ' Parte Superior
            cmbSedes.Text = String.Empty
            cmbNotificadores.Text = String.Empty
            FechaNotificacion.Text = String.Empty
            ' The barcode field is emptied while Descargando is still set, so CambioCodigoBarras
            ' does not write the empty text back.
            LimpiarCodigoDeBarras()
            lblValidacion.Text = String.Empty

        End If
        ' Eliminar la referencia al acuse
        acuseCargado = Nothing

        ' permitir ejecución de eventos
        Descargando = False

        ' acuseCargado is Nothing at this point, so this call only disables the inputs.
        RealizarValidacion()
    End Sub

#Region "Funciones Generales para el tratamiento de efectos (habilitar campos, avisos con colores...)"

    ''' <summary>
    ''' Both the Checked and Unchecked events go to ProcesarMarca with the new tick state.
    ''' </summary>
    Private Sub checkBoxMarcado(sender As System.Object, e As System.Windows.RoutedEventArgs)
        ProcesarMarca(sender, True)
    End Sub
    Private Sub checkBoxDesMarcado(sender As System.Object, e As System.Windows.RoutedEventArgs)
        ProcesarMarca(sender, False)
    End Sub

    ''' <summary>
    ''' Writes a user tick to the tagged Casilla and repaints that box from the resulting state.
    ''' </summary>
    Private Sub ProcesarMarca(chk As CheckBox, marca As Boolean)
        If Cargando Or Descargando Then
            Return
        Else


            ' Boxes without a Tag have no Casilla behind them, so the click changes nothing in the
            ' model.
            If Not IsNothing(chk.Tag) Then


                ' Obtener la casilla
                Dim casillaOMR As Casilla = chk.Tag
                If marca Then
                    casillaOMR.EstadoMarca = EstadoMarcaEnum.Marcada


                    ' Any manual mark counts as a successful read and clears the previous error
                    ' text.
                    If Not acuseCargado.OmrOk Then
                        acuseCargado.OmrOk = True
                        acuseCargado.LastErrorMessage = String.Empty
                    End If
                Else
                    casillaOMR.EstadoMarca = EstadoMarcaEnum.NoMarcada

                End If


                ' Setting IsChecked here to the value it already has raises no new event, so this
                ' does not loop back into ProcesarMarca.
                Select Case casillaOMR.EstadoMarca
                    Case EstadoMarcaEnum.Marcada
                        chk.Background = Brushes.GreenYellow
                        chk.IsChecked = True
                    Case EstadoMarcaEnum.Dudosa
                        chk.Background = Brushes.Yellow
                        chk.IsChecked = True

                    Case EstadoMarcaEnum.NoMarcada
                        chk.Background = Brushes.White
                        chk.IsChecked = False
                    Case Else

                End Select
                ' The acuse is revalidated after each change of mark.
                RealizarValidacion()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Enables the inputs only when an acuse is loaded. Then it runs the acuse's own validation and
    ''' shows either the chosen result or the error message.
    ''' </summary>
    Private Sub RealizarValidacion()
        Dim bool As Boolean = acuseCargado IsNot Nothing

        For Each ctl As Control In New List(Of Control) From {cmbSedes, cmbNotificadores, FechaNotificacion, FechaEscaneo, cmbResultado}
            ' Xor is True only when the current state differs from the target. For example,
            ' IsEnabled True with no acuse gives True Xor False = True, so the control is
            ' disabled. Controls that are already right are left untouched.
            If ctl.IsEnabled Xor bool Then
                ctl.IsEnabled = bool
            End If
        Next
        For Each control As Object In panelDeChecks.Children
            If control.GetType Is GetType(DockPanel) Then


                For Each item As Object In control.Children


                    ' Only the boxes inside row panels are switched. Labels, blanks and the
                    ' barcode TextBox keep their state.
                    If item.GetType Is GetType(CheckBox) AndAlso (item.IsEnabled Xor bool) Then
                        item.IsEnabled = bool
                    End If
                Next
            End If
        Next

        If bool Then
            ' ValidarAcuseRecibo is expected to set Casillas.Resultado and LastErrorMessage, which
            ' are read next.
            acuseCargado.ValidarAcuseRecibo()

            ' An undefined result clears the combo and shows the validation error. Any other
            ' result is selected and the error is cleared.
            If acuseCargado.Casillas.Resultado = CasillaTypeEnum.No_definida Then
                cmbResultado.SelectedItem = Nothing
                cmbResultado.SelectedIndex = -1
                cmbResultado.Text = ""
                lblValidacion.Text = acuseCargado.LastErrorMessage
            Else
                cmbResultado.SelectedValue = acuseCargado.Casillas.Resultado
                lblValidacion.Text = String.Empty
            End If

        End If
    End Sub

    ''' <summary>
    ''' Also fires when RealizarValidacion sets SelectedValue. It does not call RealizarValidacion
    ''' itself, so no loop arises.
    ''' </summary>
    Private Sub cmbResultado_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Cargando OrElse (acuseCargado Is Nothing) Then
            Return
        Else

            Dim combo As ComboBox = sender

            Dim selectedItem As Casilla = Nothing
            If e.AddedItems.Count > 0 Then
                selectedItem = e.AddedItems(0)
            End If
            ' An empty selection, as when validation clears the combo, resets the result.
            If selectedItem Is Nothing Then
                acuseCargado.Casillas.Resultado = Nothing
            Else
                ' The write is skipped when the selection already matches the model, which is the
                ' case after a programmatic selection.
                If acuseCargado.Casillas.Resultado <> selectedItem.TipoCasilla Then
                    acuseCargado.Casillas.Resultado = selectedItem.TipoCasilla

                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' A new site reloads the notifier list for it and clears the notifier chosen for the previous
    ''' site.
    ''' </summary>
    Private Sub cmbSedes_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        If Cargando OrElse Descargando OrElse IsNothing(acuseCargado) Then
            Return
        Else
            acuseCargado.Sede = cmbSedes.Text

            cmbNotificadores.ItemsSource = _acuseReciboHelper.CargadorNotificadores.CargarNotificadoresPorNombreSede(cmbSedes.Text)
            cmbNotificadores.Text = String.Empty

            RealizarValidacion()
        End If
    End Sub

    Private Sub cmbNotificadores_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        ' The typed or chosen notifier name is stored as is.
        GestionarCambioYValidacion(Sub() acuseCargado.Notificador = cmbNotificadores.Text)



    End Sub

    Private Sub FechaNotificacion_SelectedDateChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        GestionarCambioYValidacion(Sub()
                                       If Not IsNothing(FechaNotificacion.SelectedDate) Then
                                           If Not IsNothing(FechaNotificacion.SelectedDate.Value) Then
                                               ' Only the date part is kept. For example, a value
                                               ' of 14:30 becomes 00:00 of the same day.
                                               acuseCargado.FechaResultado = FechaNotificacion.SelectedDate.Value.Date
                                           End If
                                       Else
                                           acuseCargado.FechaResultado = Nothing
                                       End If
                                   End Sub)

    End Sub

    Private Sub FechaEscaneo_SelectedDateChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        GestionarCambioYValidacion(Sub()
                                       If Not IsNothing(FechaEscaneo.SelectedDate) Then
                                           If Not IsNothing(FechaEscaneo.SelectedDate.Value) Then
                                               acuseCargado.FechaEscaneo = FechaEscaneo.SelectedDate.Value.Date
                                           End If
                                       Else
                                           acuseCargado.FechaEscaneo = Nothing
                                       End If
                                   End Sub)

    End Sub

    Private Sub CambioCodigoBarras(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)

        GestionarCambioYValidacion(Sub()
                                       ' Surrounding spaces are removed before the value is
                                       ' stored. A field holding only spaces therefore stores an
                                       ' empty value and sets OmrOk to False.
                                       acuseCargado.CodigoBarras.Valor = DirectCast(sender, TextBox).Text.Trim
                                       acuseCargado.OmrOk = Not String.IsNullOrWhiteSpace(acuseCargado.CodigoBarras.Valor)
                                   End Sub)

    End Sub


    ''' <summary>
    ''' Changes are ignored while loading, unloading or with no acuse. Otherwise the change is applied first,
    ''' then the form is revalidated.
    ''' </summary>
    Private Sub GestionarCambioYValidacion(ByVal f As Action)
        If Cargando Or Descargando Or IsNothing(acuseCargado) Then
            Return
        Else
            f.Invoke()
            RealizarValidacion()
        End If
    End Sub
#End Region

End Class
