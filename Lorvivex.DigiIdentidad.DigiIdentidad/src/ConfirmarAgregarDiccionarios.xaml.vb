' Shows a grid of proposed dictionary terms and corrections, lets the user pick cells, and on
' acceptance writes the picked items into the matching shared dictionary of Core.Diccionarios. The
' constructor exposes the row collection as DataContext. The Loaded handler restyles cells and
' hides empty columns. The mouse handler and the select-all and deselect-all buttons change cell
' selection. Aceptar_Click then reads each row's selection flags and calls CrearNuevaClave,
' AnadirNuevaCorreccion and Guardar on the dictionary named by the row. If nothing was stored, it
' asks for confirmation unless a saved setting turns that question off, and it reports the outcome
' to the caller through DialogResult.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media
Imports Lorvivex.DigiIdentidad.Localization


Public Class ConfirmarAgregarDiccionarios

    ''' <summary>
    ''' Holds the same collection instance the caller passed in and that serves as DataContext, so
    ''' Aceptar_Click reads the flags the grid's bindings changed.
    ''' </summary>
    Private Property _coleccion As ObservableCollection(Of TerminoCorreccionesDic)
    ''' <summary>
    ''' Stays Nothing when the one-argument constructor is used, and then every city-to-province or
    ''' city-to-country link in Aceptar_Click is skipped.
    ''' </summary>
    Private Property _documentoActual As Core.ntnDocumentoIdentidad = Nothing

    ''' <summary>
    ''' InitializeComponent runs first so the XAML-declared grid exists, and then the collection is
    ''' exposed through DataContext for the XAML bindings.
    ''' </summary>
    Public Sub New(coleccion As ObservableCollection(Of TerminoCorreccionesDic))
        InitializeComponent()
        _coleccion = coleccion
        Me.DataContext = _coleccion
    End Sub

    ''' <summary>
    ''' Chains to the first constructor, then keeps the document whose Localidad, LugarNacimiento
    ''' and province fields decide where a newly added city gets linked.
    ''' </summary>
    Public Sub New(coleccion As ObservableCollection(Of TerminoCorreccionesDic), documentoActual As Core.ntnDocumentoIdentidad)
        Me.New(coleccion)
        _documentoActual = documentoActual
    End Sub

    ''' <summary>
    ''' Handles each row on its own: it may create a key, may attach corrections, and saves that
    ''' row's dictionary if either happened; algoNuevoAcontecidoYDebeGuardarse records whether any
    ''' row changed.
    ''' </summary>
    Private Sub Aceptar_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim algoNuevoAcontecidoYDebeGuardarse As Boolean = False

        For Each elemento In _coleccion
            Dim crearNuevaClave As Boolean = False
            ' Finds the public shared property of Core.Diccionarios whose name equals
            ' elemento.Diccionario, so "Localidades" reaches Core.Diccionarios.Localidades;
            ' GetValue returns Object, so ExisteClave, CrearNuevaClave and the rest are resolved
            ' late-bound at run time, and a name with no such property leaves this Nothing.
            Dim correccionModalClass = GetType(Core.Diccionarios).GetProperty(elemento.Diccionario, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)


            'elemento.TerminoSeleccionado: ya que expresamente se ha seleccionado la opcion de crear un nuevo termino y
            'no existe dicho termino en el diccionario, entonces se añade al fichero.
            If elemento.Termino IsNot Nothing AndAlso elemento.TerminoSeleccionado AndAlso Not correccionModalClass.GetValue(Nothing, Nothing).ExisteClave(elemento.Termino) Then
                correccionModalClass.GetValue(Nothing, Nothing).CrearNuevaClave(elemento.Termino)
                crearNuevaClave = True
            ElseIf elemento.Termino IsNot Nothing AndAlso (elemento.Correccion1Seleccionada OrElse elemento.Correccion2Seleccionada) AndAlso Not correccionModalClass.GetValue(Nothing, Nothing).ExisteClave(elemento.Termino) Then
                correccionModalClass.GetValue(Nothing, Nothing).CrearNuevaClave(elemento.Termino)
                crearNuevaClave = True
            End If

            ' At this point the flag is true only if a key was just created, so existing terms
            ' never get a new city link.
            If crearNuevaClave Then
                ' Example: Diccionario "Localidades", a term equal to the document's Localidad, a
                ' Provincia that is a known key of Provincias, and a city not yet in
                ' CiudadesProvincias, so the city is linked to that province and
                ' CiudadesProvincias is saved at once.
                If elemento.Diccionario = "Localidades" AndAlso (_documentoActual IsNot Nothing) AndAlso Core.Diccionarios.Provincias.ExisteClave(_documentoActual.Provincia) AndAlso elemento.Termino = _documentoActual.Localidad AndAlso (Not Core.Diccionarios.CiudadesProvincias.ExisteCiudad(elemento.Termino)) Then
                    Core.Diccionarios.CiudadesProvincias.CrearNuevaCiudadProvincia(elemento.Termino, _documentoActual.Provincia)
                    Core.Diccionarios.CiudadesProvincias.Guardar()

                ElseIf elemento.Diccionario = "Localidades" AndAlso (_documentoActual IsNot Nothing) AndAlso Core.Diccionarios.Provincias.ExisteClave(_documentoActual.ProvinciaNacimiento) AndAlso elemento.Termino = _documentoActual.LugarNacimiento AndAlso (Not Core.Diccionarios.CiudadesProvincias.ExisteCiudad(elemento.Termino)) Then
                    Core.Diccionarios.CiudadesProvincias.CrearNuevaCiudadProvincia(elemento.Termino, _documentoActual.ProvinciaNacimiento)
                    Core.Diccionarios.CiudadesProvincias.Guardar()

                ElseIf elemento.Diccionario = "GrandesCiudades" AndAlso (_documentoActual IsNot Nothing) AndAlso Core.Diccionarios.Paises.ExisteClave(_documentoActual.ProvinciaNacimiento) AndAlso elemento.Termino = _documentoActual.LugarNacimiento AndAlso (Not Core.Diccionarios.CiudadesPaises.ExisteCiudad(elemento.Termino)) Then
                    Core.Diccionarios.CiudadesPaises.CrearNuevaCiudad(elemento.Termino, _documentoActual.ProvinciaNacimiento)
                    Core.Diccionarios.CiudadesPaises.Guardar()
                End If
            End If


            'elemento.CorrecciónSeleccionada: ya que expresamente se ha seleccionado la opcion de crear un nuevo/as corrección/es y
            'existe o no dicho termino en el diccionario, se añade o se agrega la nueva corrección al fichero referente al termino.
            If elemento.Correccion1 IsNot Nothing AndAlso elemento.Correccion1Seleccionada Then
                correccionModalClass.GetValue(Nothing, Nothing).AnadirNuevaCorreccion(elemento.Termino, elemento.Correccion1)
                crearNuevaClave = True
            End If
            If elemento.Correccion2 IsNot Nothing AndAlso elemento.Correccion2Seleccionada Then
                correccionModalClass.GetValue(Nothing, Nothing).AnadirNuevaCorreccion(elemento.Termino, elemento.Correccion2)
                crearNuevaClave = True
            End If

            ' Guardar runs once per changed row, so a dictionary named by several changed rows is
            ' saved that many times.
            If crearNuevaClave Then
                algoNuevoAcontecidoYDebeGuardarse = True
                correccionModalClass.GetValue(Nothing, Nothing).Guardar()
            End If
        Next

        'Si no se ha editado, añadido o corregido ningun termino --> significa que no se ha seleccionado nada 
        'en la lista, con lo que se pide la confirmacion
        If Not algoNuevoAcontecidoYDebeGuardarse Then
            ' Once the user has ticked the option not to be asked again, accepting with no
            ' selection closes straight away.
            If Not OpcionesDiccionarios.Default.NoVolverAComprobarNoSeleccionCorreccionesAlVuelo Then
                Dim textoPre = LocalizeResources.GetString(ResourceKeys.ConfirmarAgregarDiccionarios_Aceptar_Click_textoPregunta) & vbNewLine & vbNewLine & LocalizeResources.GetString(ResourceKeys.ConfirmarAgregarDiccionarios_Aceptar_Click_textoPregunta2)
                Dim tituloPre = LocalizeResources.GetString(ResourceKeys.ConfirmarAgregarDiccionarios_Aceptar_Click_tituloForm)
                Dim preguntaNotificacionDiccionarios As New MsgBoxPreguntaConCheckNoVolverAMostrar(textoPre, tituloPre, OpcionesDiccionarios.Default.NoVolverAComprobarNoSeleccionCorreccionesAlVuelo)
                ' The question text is also written directly into the box's txtTextoPregunta,
                ' after the constructor has received it.
                preguntaNotificacionDiccionarios.txtTextoPregunta.Text = textoPre
                preguntaNotificacionDiccionarios.Owner = Me
                ' ShowDialog returns Nullable(Of Boolean): False makes Not true, so this window
                ' stays open and nothing more happens; True, or Nothing when the box is closed
                ' without an answer, falls to the Else branch and acceptance goes on. Either way
                ' the checkbox is read first.
                If Not preguntaNotificacionDiccionarios.ShowDialog() Then
                    comprobarNoVolverAMostrar(preguntaNotificacionDiccionarios)
                    preguntaNotificacionDiccionarios.Close()
                    Return
                Else
                    comprobarNoVolverAMostrar(preguntaNotificacionDiccionarios)
                    preguntaNotificacionDiccionarios.Close()
                End If
            End If
        End If


        ' Reached after any writes, or after a confirmed empty selection; the caller of ShowDialog
        ' then sees True.
        Me.DialogResult = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Stores only a tick and saves the settings at once; it never sets the option back to False.
    ''' </summary>
    Private Sub comprobarNoVolverAMostrar(formulario As MsgBoxPreguntaConCheckNoVolverAMostrar)
        If formulario.chkNoVolverAMostrar.IsChecked Then
            OpcionesDiccionarios.Default.NoVolverAComprobarNoSeleccionCorreccionesAlVuelo = True
            OpcionesDiccionarios.Default.Save()
        End If
    End Sub

    ''' <summary>
    ''' Nothing is written to any dictionary on this path, because all writes happen in
    ''' Aceptar_Click.
    ''' </summary>
    Private Sub Cancelar_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Me.DialogResult = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Depth-first search that tests each child before searching inside it and stops at the first
    ''' match, so the shallowest match on the first branch wins; it returns Nothing when no
    ''' descendant is of type T.
    ''' </summary>
    Private Shared Function GetVisualChild(Of T As Visual)(parent As Visual) As T
        Dim child As T = Nothing
        Dim numVisuals As Integer = VisualTreeHelper.GetChildrenCount(parent)
        For i As Integer = 0 To numVisuals - 1
            Dim v As Visual = DirectCast(VisualTreeHelper.GetChild(parent, i), Visual)
            child = TryCast(v, T)
            If child Is Nothing Then
                child = GetVisualChild(Of T)(v)
            End If
            If child IsNot Nothing Then
                Exit For
            End If
        Next
        Return child
    End Function
    ''' <summary>
    ''' Always takes column index 1, whatever column cellInfo names, so the mouse handler can reach
    ''' the row's term cell; it gives Nothing when the row container has not been generated.
    ''' </summary>
    Private Shared Function TryToFindCeldaTermino(grid As DataGrid, cellInfo As DataGridCellInfo) As DataGridCell
        Dim cell As DataGridCell = Nothing
        Dim rowContainer As DataGridRow = DirectCast(grid.ItemContainerGenerator.ContainerFromItem(cellInfo.Item), DataGridRow)
        If rowContainer IsNot Nothing Then
            Dim presenter As DataGridCellsPresenter = GetVisualChild(Of DataGridCellsPresenter)(rowContainer)
            Dim columnIndex As Integer = 1
            cell = TryCast(presenter.ItemContainerGenerator.ContainerFromIndex(columnIndex), DataGridCell)
        End If
        Return cell
    End Function

    ''' <summary>
    ''' Resolves the cell for the column in cellInfo; a column that is not in grid.Columns gives
    ''' index -1, and a row without a generated container also gives Nothing.
    ''' </summary>
    Private Shared Function TryToFindGridCell(grid As DataGrid, cellInfo As DataGridCellInfo) As DataGridCell
        Dim cell As DataGridCell = Nothing
        Dim rowContainer As DataGridRow = DirectCast(grid.ItemContainerGenerator.ContainerFromItem(cellInfo.Item), DataGridRow)
        If rowContainer IsNot Nothing Then
            Dim presenter As DataGridCellsPresenter = GetVisualChild(Of DataGridCellsPresenter)(rowContainer)
            Dim columnIndex As Integer = grid.Columns.IndexOf(cellInfo.Column)
            If columnIndex > -1 Then
                cell = TryCast(presenter.ItemContainerGenerator.ContainerFromIndex(columnIndex), DataGridCell)
            End If
        End If
        Return cell

    End Function

    ''' <summary>
    ''' Both loops start at column 1, so column 0 is never restyled or hidden; CurrentCell is moved
    ''' to each cell in turn only so TryToFindGridCell can locate it.
    ''' </summary>
    Private Sub DataGridConfirmarAgregarDiccionarios_Loaded(sender As Object, e As System.Windows.RoutedEventArgs)

        'Recorrido entre las filas y columnas del DataGrid
        For rowIndex As Integer = 0 To DataGridConfirmarAgregarDiccionarios.Items.Count - 1
            For columnIndex As Integer = 1 To DataGridConfirmarAgregarDiccionarios.Columns.Count - 1
                DataGridConfirmarAgregarDiccionarios.CurrentCell = New DataGridCellInfo(DataGridConfirmarAgregarDiccionarios.Items(rowIndex), DataGridConfirmarAgregarDiccionarios.Columns(columnIndex))
                Dim celdaSelecionada As DataGridCell = TryToFindGridCell(DataGridConfirmarAgregarDiccionarios, DataGridConfirmarAgregarDiccionarios.CurrentCell)
                Dim correccionModalClass = GetType(Core.Diccionarios).GetProperty(DataGridConfirmarAgregarDiccionarios.Items(rowIndex).Diccionario, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)

                ' Content is read late-bound through a Text property; empty cells, and term cells
                ' whose term the dictionary already has, both get NoFocusColumStyle.
                If celdaSelecionada IsNot Nothing AndAlso String.IsNullOrEmpty(celdaSelecionada.Content.Text) Then
                    celdaSelecionada.Style = CType(DataGridConfirmarAgregarDiccionarios.Resources("NoFocusColumStyle"), Style)
                ElseIf celdaSelecionada IsNot Nothing AndAlso columnIndex = 1 AndAlso correccionModalClass.GetValue(Nothing, Nothing).ExisteClave(DataGridConfirmarAgregarDiccionarios.Items(rowIndex).Termino) Then
                    celdaSelecionada.Style = CType(DataGridConfirmarAgregarDiccionarios.Resources("NoFocusColumStyle"), Style)
                End If
            Next
        Next

        'Oculta las columnas completamente vacias
        Dim totalIndexColumnas As Integer = DataGridConfirmarAgregarDiccionarios.Columns.Count - 1
        ' Example: with three rows where no row has a second correction, no cell in that column
        ' has text and the column is collapsed; a cell whose row has no container counts as empty
        ' here.
        For columnIndex As Integer = 1 To totalIndexColumnas
            'comprobar que no sea la primera columna(terminos erroneos)
            'recorrido entre filas los elementos que recorre entre columnas
            Dim algunaCeldaConContenidoEnLaColumna As Boolean = False
            For rowIndex As Integer = 0 To DataGridConfirmarAgregarDiccionarios.Items.Count - 1
                DataGridConfirmarAgregarDiccionarios.CurrentCell = New DataGridCellInfo(DataGridConfirmarAgregarDiccionarios.Items(rowIndex), DataGridConfirmarAgregarDiccionarios.Columns(columnIndex))
                Dim celdaColumnaSeleccionada As DataGridCell = TryToFindGridCell(DataGridConfirmarAgregarDiccionarios, DataGridConfirmarAgregarDiccionarios.CurrentCell)
                If celdaColumnaSeleccionada IsNot Nothing AndAlso Not String.IsNullOrEmpty(celdaColumnaSeleccionada.Content.Text) Then
                    algunaCeldaConContenidoEnLaColumna = True
                    Exit For
                End If
            Next
            'Si no se encuentra ninguna celda con contenido en toda la columna, se oculta.
            If Not algunaCeldaConContenidoEnLaColumna Then
                'Cada columna que no contenga ningun elemento será oculta             
                DataGridConfirmarAgregarDiccionarios.Columns(columnIndex).Visibility = System.Windows.Visibility.Collapsed
            End If
        Next
    End Sub


    ''' <summary>
    ''' Tries the parent in this order: the content parent, then the logical Parent for content
    ''' elements, then a FrameworkElement's logical Parent, then the visual parent, so elements
    ''' outside the visual tree can still be walked.
    ''' </summary>
    Private Shared Function GetParentObject(child As DependencyObject) As DependencyObject
        If child Is Nothing Then
            Return Nothing
        End If

        'Adquirir objeto fundamental para logica en arbol visual o tambien no visible
        Dim contentElement As ContentElement = TryCast(child, ContentElement)

        If contentElement IsNot Nothing Then
            Dim parent As DependencyObject = ContentOperations.GetParent(contentElement)
            If parent IsNot Nothing Then
                Return parent
            End If

            Dim fce As FrameworkContentElement = TryCast(contentElement, FrameworkContentElement)
            Return (If(fce IsNot Nothing, fce.Parent, Nothing))
        End If

        'Padre visual
        Dim framworkElement As FrameworkElement = TryCast(child, FrameworkElement)
        If framworkElement IsNot Nothing Then
            Dim parent As DependencyObject = framworkElement.Parent
            If parent IsNot Nothing Then
                Return parent
            End If
        End If

        'logica del arbol visual
        Return VisualTreeHelper.GetParent(child)

    End Function

    ''' <summary>
    ''' Climbs one parent per recursive call until an ancestor of type T is found, or returns
    ''' Nothing once the root is passed.
    ''' </summary>
    Private Shared Function TryFindParent(Of T As DependencyObject)(child As DependencyObject) As T
        'Obtener el padre
        Dim parentObject As DependencyObject = GetParentObject(child)

        If parentObject Is Nothing Then
            Return Nothing
        End If

        'revision si es de tipo correcto
        Dim parent As T = TryCast(parentObject, T)
        If parent IsNot Nothing Then
            Return parent
        Else
            'Seguir buscando hacia arriba
            Return TryFindParent(Of T)(parentObject)
        End If
    End Function

    ''' <summary>
    ''' Hit-tests the point in reference's own coordinates and returns the hit element itself or its
    ''' nearest ancestor of type T, such as the DataGridCell holding a clicked TextBlock.
    ''' </summary>
    Private Shared Function TryFindFromPoint(Of T As DependencyObject)(reference As UIElement, point As Point) As T
        'Encontrar instancia en el punto
        Dim element As DependencyObject = TryCast(reference.InputHitTest(point), DependencyObject)

        If element Is Nothing Then
            Return Nothing
        ElseIf TypeOf element Is T Then
            Return TryCast(element, T)
        Else
            'Tratar encontrar el padre correcto
            Return TryFindParent(Of T)(element)
        End If
    End Function

    ''' <summary>
    ''' A plain click toggles the cell's selection by hand, and marking the event handled keeps the
    ''' DataGrid from running its own selection; a click with Ctrl or Shift held keeps the grid's
    ''' default behaviour.
    ''' </summary>
    Private Sub DataGridConfirmarAgregarDiccionarios_PreviewMouseLeftButtonDown(sender As Object, e As Input.MouseButtonEventArgs) Handles DataGridConfirmarAgregarDiccionarios.PreviewMouseLeftButtonDown

        Dim tappedCell As DataGridCell = TryFindFromPoint(Of DataGridCell)(DataGridConfirmarAgregarDiccionarios, e.GetPosition(DataGridConfirmarAgregarDiccionarios))
        Dim teclasModificadoras As ModifierKeys = Keyboard.PrimaryDevice.Modifiers

        If tappedCell IsNot Nothing AndAlso (teclasModificadoras And ModifierKeys.Control) = 0 AndAlso (teclasModificadoras And ModifierKeys.Shift) = 0 Then
            tappedCell.IsSelected = Not tappedCell.IsSelected
            ' Selecting a correction cell also selects the term cell in the same row when that
            ' cell accepts hit testing, but deselecting leaves the term cell selected.
            If tappedCell.IsSelected Then

                'Seleccion en la propia celdas de termino
                DataGridConfirmarAgregarDiccionarios.CurrentCell = New DataGridCellInfo(tappedCell)
                Dim terminoCell As DataGridCell = TryToFindCeldaTermino(DataGridConfirmarAgregarDiccionarios, DataGridConfirmarAgregarDiccionarios.CurrentCell)

                'escenario segun clase, si es visible y no esta seleccionado
                If terminoCell IsNot Nothing AndAlso terminoCell.IsHitTestVisible AndAlso Not terminoCell.IsSelected Then
                    terminoCell.IsSelected = True
                End If

            End If

            e.Handled = True
        End If

    End Sub


    ''' <summary>
    ''' Selects every cell from column 1 on whose row is generated, leaving cells with
    ''' IsHitTestVisible false unchanged, so styled cells stay unselected.
    ''' </summary>
    Private Sub SelecTodo_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        'Recorrido entre las filas y columnas del DataGrid
        For rowIndex As Integer = 0 To DataGridConfirmarAgregarDiccionarios.Items.Count - 1
            For columnIndex As Integer = 1 To DataGridConfirmarAgregarDiccionarios.Columns.Count - 1
                DataGridConfirmarAgregarDiccionarios.CurrentCell = New DataGridCellInfo(DataGridConfirmarAgregarDiccionarios.Items(rowIndex), DataGridConfirmarAgregarDiccionarios.Columns(columnIndex))
                Dim celdaSelecionada As DataGridCell = TryToFindGridCell(DataGridConfirmarAgregarDiccionarios, DataGridConfirmarAgregarDiccionarios.CurrentCell)
                If celdaSelecionada IsNot Nothing AndAlso celdaSelecionada.IsHitTestVisible AndAlso Not celdaSelecionada.IsSelected Then
                    celdaSelecionada.IsSelected = True
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Mirrors SelecTodo_Click: it clears selection only on hit-test-visible cells, so a selected
    ''' cell that is not hit-test visible keeps its state.
    ''' </summary>
    Private Sub DeselecTodo_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        'Recorrido entre las filas y columnas del DataGrid
        For rowIndex As Integer = 0 To DataGridConfirmarAgregarDiccionarios.Items.Count - 1
            For columnIndex As Integer = 1 To DataGridConfirmarAgregarDiccionarios.Columns.Count - 1
                DataGridConfirmarAgregarDiccionarios.CurrentCell = New DataGridCellInfo(DataGridConfirmarAgregarDiccionarios.Items(rowIndex), DataGridConfirmarAgregarDiccionarios.Columns(columnIndex))
                Dim celdaSelecionada As DataGridCell = TryToFindGridCell(DataGridConfirmarAgregarDiccionarios, DataGridConfirmarAgregarDiccionarios.CurrentCell)
                If celdaSelecionada IsNot Nothing AndAlso celdaSelecionada.IsHitTestVisible AndAlso celdaSelecionada.IsSelected Then
                    celdaSelecionada.IsSelected = False
                End If
            Next
        Next
    End Sub

End Class
