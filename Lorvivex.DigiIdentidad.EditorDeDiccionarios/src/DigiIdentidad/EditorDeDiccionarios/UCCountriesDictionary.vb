' A user control that edits a country dictionary held in a grid. ReloadData reads the dictionary
' from CurrentPath, sorts its countries and binds them to grdTerms as a BindingList. Adding,
' editing and deleting then work on that bound list and on the Pais objects in it, and SaveAs
' writes CurrentDictionary to a given path. CurrentDictionary and CountriesList are assigned only
' in ReloadData, so it has to run before the other term operations have data to act on. Cell
' painting is taken over by a handler that fills cells with colours from a GridConfig built when
' the control is created.
Imports Lorvivex.DigiIdentidad.Localization.EditorDeDiccionarios


Namespace DigiIdentidad.EditorDeDiccionarios
Public Class UCCountriesDictionary
    Implements IDictionary


    ''' <summary>
    ''' Diccionario Paises
    ''' </summary>
    Public Property CurrentDictionary As Core.DiccionarioInformacionPaises

    ''' <summary>
    ''' Obtiene o establece la coleccion de paises
    ''' </summary>
    Public Property CountriesList As ComponentModel.BindingList(Of Core.Pais)

    ''' <summary>
    ''' Obtiene o establece la ruta al diccionario que se está editando (opcional)
    ''' </summary>
    Public Property CurrentPath As String Implements IDictionary.CurrentPath

    ''' <summary>
    ''' GridHelper, tiene funciones Overloaded, las cuales serán utilizadas.
    ''' </summary>
    Private Property _GridHelper As New GridHelper

    ''' <summary>
    ''' Almacena un GridConfig para configurar nuestros GridView.
    ''' </summary>
    Private EnhanceLookAndFeel As GridConfig = GetGridLookAndFeel()

    'Constructor para diccionario países
    ''' <summary>
    ''' Constructor Por Defecto
    ''' </summary>
    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        UcGridFilter1.RelatedGrid = grdTerms
        ' Both visible captions come from the localized resources, so the control shows text in
        ' the current resource language without designer changes.
        UcGridFilter1.Label.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCCountriesDictionary_New_UcGridFilter1LabelText)
        Label1.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCCountriesDictionary_New_Label1)
    End Sub

    ''' <summary>
    ''' Recarga los datos contenidos en el UserControl
    ''' </summary>
    Public Sub ReloadData() Implements IDictionary.ReloadData

        ' A path is a precondition. Null, empty or whitespace-only paths raise a
        ' ConstraintException before anything is read, so the data already loaded stays in place.
        If String.IsNullOrWhiteSpace(CurrentPath) Then Throw New ConstraintException(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCCountriesDictionary_ReloadData_ConstraintException))

        ' The dictionary is read into a local and forced to load first. CurrentDictionary is only
        ' replaced once ForzarCarga returns without throwing.
        Dim Leido As New Core.DiccionarioInformacionPaises(CurrentPath)
        Leido.ForzarCarga()
        CurrentDictionary = Leido
        Dim paises As List(Of Core.Pais) = CurrentDictionary.ObtenerListaPaises()
        ' The list is sorted with the default comparison of Pais. AddNewTerm relies on this order
        ' when it walks the rows with CompareTo to find an insertion point.
        paises.Sort()
        ' Wrapping the sorted list in a BindingList lets the Insert, Add and Remove calls in the
        ' other methods reach the grid through list-change notifications.
        CountriesList = New ComponentModel.BindingList(Of Core.Pais)(paises)
        grdTerms.DataSource = CountriesList

        ' Column sizing runs after the data source is set, so the named columns are looked up on
        ' the bound grid.
        ConfigureGrids()
    End Sub

    ''' <summary>
    ''' Eliminar del diccionario el Item que se encuentra seleccionado en el grid
    ''' </summary>
    Public Sub DelTerm() Implements IDictionary.DelTerm
        ' With no selected row, the method does nothing.
        If _GridHelper.ThereIsARowSelected(grdTerms) Then
            Dim frmDelete As New ConfirmationForm
            ' The confirmation dialog shows the first cell of the selected row, converted to upper
            ' case.
            frmDelete.SetElement(grdTerms.SelectedRows(0).Cells(0).Value.ToString().ToUpper)

            If frmDelete.ShowDialog = DialogResult.OK Then
                ' The bound Pais is removed from CountriesList rather than from the grid's rows,
                ' so the grid updates through the binding.
                CountriesList.Remove(DirectCast(grdTerms.SelectedRows(0).DataBoundItem, Core.Pais))
            End If

        End If
    End Sub

    ''' <summary>
    ''' Agrega un nuevo elemento a la coleccion de terminos del diccionario
    ''' </summary>
    Public Sub AddNewTerm() Implements IDictionary.AddNewTerm
        ' When no dictionary has been loaded yet, the method returns without opening the dialog.
        If IsNothing(CurrentDictionary) Then Return
        Dim frmAddCountry As New EditCountryInfo()
        frmAddCountry.TitleForm.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCCountriesDictionary_AddNewTerm_editformTitleFormText)
        Dim dialogResult = frmAddCountry.ShowDialog()

        If dialogResult <> DialogResult.OK Then
            frmAddCountry.Dispose()
            Return
        End If

        Dim pais As Core.Pais = frmAddCountry.CurrentValue

        ' A duplicate is an exact match on Nombre against the list from CurrentDictionary. When
        ' one exists, the user is told and nothing is added.
        If CurrentDictionary.ObtenerListaPaises.Where(Function(f) f.Nombre = pais.Nombre).ToList.Count > 0 Then
            MessageBox.Show(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCCountriesDictionary_AddNewTerm_MsgBoxEseElementoYaExiste))
            frmAddCountry.Dispose()
            Return
        End If

        ' The loop stops at the first row whose Pais does not sort before the new one. For
        ' example, with rows A, C and E and a new D, i stops at 2 and D is inserted before E.
        Dim i As Integer = 0

        Do While i < grdTerms.Rows.Count AndAlso DirectCast(grdTerms.Rows(i).DataBoundItem, Core.Pais).CompareTo(pais) < 0
            i += 1
        Loop


        ' If every existing row sorts before the new country, i equals the row count and the
        ' country is appended at the end.
        If i < grdTerms.Rows.Count Then
            CountriesList.Insert(i, pais)
        Else
            CountriesList.Add(pais)
        End If
        ' The position in CountriesList is used as the grid row index, which holds because the
        ' grid is bound to that list in its own order.
        Dim newPaisRowIndex As Integer = CountriesList.IndexOf(pais)
        grdTerms.Rows(newPaisRowIndex).Selected = True
        ' Columns are resized to fit the new content before scrolling, so the selected row is
        ' brought into view.
        ConfigureGrids()
        _GridHelper.ScrollToSelectedRow(grdTerms)
        frmAddCountry.Dispose()

        grdTerms.Refresh()
        grdTerms.Focus()
    End Sub

    ''' <summary>
    ''' Edita el elemento seleccionado
    ''' </summary>
    Public Sub EditCurrentTerm() Implements IDictionary.EditCurrentTerm

        If _GridHelper.ThereIsARowSelected(grdTerms) Then

            ' The Pais bound to the selected row is edited in place. A rename therefore keeps its
            ' current position and is not re-sorted.
            Dim pais As Core.Pais = DirectCast(grdTerms.SelectedRows(0).DataBoundItem, Core.Pais)

            Dim frmEditPais = New EditCountryInfo()
            frmEditPais.TitleForm.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCCountriesDictionary_EditCurrentTerm_editformTitleFormText)

            frmEditPais.txtPais.Text = pais.Nombre
            frmEditPais.txtNacionalidad.Text = pais.Nacionalidad
            frmEditPais.txtTrigrama.Text = pais.Trigrama
            Dim dialogResult = frmEditPais.ShowDialog

            If dialogResult <> DialogResult.OK Then
                frmEditPais.Dispose()
                Return
            End If


            ' The duplicate check applies only when the name has changed, so saving the same name
            ' again is allowed. Both sides of And are evaluated.
            If frmEditPais.txtPais.Text <> pais.Nombre And CurrentDictionary.ObtenerListaPaises.Where(Function(f) f.Nombre = frmEditPais.txtPais.Text).ToList.Count > 0 Then
                MessageBox.Show(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.EditCurrentTerm_MsgBoxEseElementoYaExiste))
                frmEditPais.Dispose()
                Return
            End If
            ' The new values are written straight into the bound object, and the grid is then
            ' refreshed to redraw them.
            pais.Nombre = frmEditPais.txtPais.Text
            pais.Nacionalidad = frmEditPais.txtNacionalidad.Text
            pais.Trigrama = frmEditPais.txtTrigrama.Text

            frmEditPais.Dispose()
            grdTerms.Refresh()
            grdTerms.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Guarda el estado actual del diccionario en el path indicado como parámetro
    ''' </summary>
    ''' <param name="Path">Ruta donde se desea guardar el diccionario</param>
    Public Sub SaveAs(Path As String) Implements IDictionary.SaveAs
        ' Saving is delegated entirely to the loaded dictionary object.
        CurrentDictionary.GuardarComo(Path)
    End Sub

    Private Sub grdTerms_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles grdTerms.CellPainting
        paintGrid(sender, e)
    End Sub

    ''' <summary>
    ''' Pinta un DataGridView
    ''' </summary>
    Private Sub paintGrid(sender As Object, e As DataGridViewCellPaintingEventArgs)

        Dim currentGrid As DataGridView = DirectCast(sender, DataGridView)
        Dim myBrush As Brush

        ' RowIndex -1 is the header row. Selected data cells get the selection gradient and a bold
        ' font, header cells get the header gradient and a bold font, and all other cells get the
        ' unselected gradient.
        If ((e.RowIndex <> -1) And ((e.State And DataGridViewElementStates.Selected) = DataGridViewElementStates.Selected)) Then
            'Setting the selection background color

            myBrush = New System.Drawing.Drawing2D.LinearGradientBrush(e.CellBounds, EnhanceLookAndFeel.SelectedRowsBrushColor1, EnhanceLookAndFeel.SelectedRowsBrushColor2, EnhanceLookAndFeel.SelectedRowsBrushGradientMode)

            e.CellStyle.Font = New Font(currentGrid.Font, FontStyle.Bold)

        ElseIf e.RowIndex = -1 Then
            'Setting the header background color

            myBrush = New System.Drawing.Drawing2D.LinearGradientBrush(e.CellBounds, EnhanceLookAndFeel.HeaderRowsBrushColor1, EnhanceLookAndFeel.HeaderRowsBrushColor2, EnhanceLookAndFeel.HeaderRowsBrushGradientMode)

            e.CellStyle.Font = New Font(currentGrid.Font, FontStyle.Bold)
        Else
            'Setting unselected rows background color

            myBrush = New System.Drawing.Drawing2D.LinearGradientBrush(e.CellBounds, EnhanceLookAndFeel.UnSelectedRowsBrushColor1, EnhanceLookAndFeel.UnSelectedRowsBrushColor2, EnhanceLookAndFeel.UnSelectedRowsBrushGradientMode)
        End If

        ' The background is filled by hand, then only the border and content are painted. Setting
        ' Handled stops the grid from painting the cell again over this fill.
        e.Graphics.FillRectangle(myBrush, e.CellBounds)

        ' Each paint call creates a new brush, so it is disposed as soon as the fill is done.
        myBrush.Dispose()

        e.Paint(e.CellBounds, DataGridViewPaintParts.Border Or DataGridViewPaintParts.ContentForeground)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Obtiene la configuracion del Grid
    ''' </summary>
    Private Function GetGridLookAndFeel() As GridConfig

        Dim config As New GridConfig

        ' The selected-row gradient uses this colour at both ends, and the unselected rows use
        ' white at both ends, so both fills come out as solid colours.
        Dim color_seleccion As Color = Color.FromArgb(50, 152, 220)

        config.HeaderRowsBrushColor1 = Color.DarkGray
        config.HeaderRowsBrushColor2 = Color.Gainsboro
        config.HeaderRowsBrushGradientMode = Drawing2D.LinearGradientMode.Vertical
        config.SelectedRowsBrushColor1 = color_seleccion
        config.SelectedRowsBrushColor2 = color_seleccion
        config.SelectedRowsBrushGradientMode = Drawing2D.LinearGradientMode.Vertical
        config.UnSelectedRowsBrushColor1 = Color.White
        config.UnSelectedRowsBrushColor2 = Color.White
        config.UnSelectedRowsBrushGradientMode = Drawing2D.LinearGradientMode.Vertical

        Return config
    End Function

    ''' <summary>
    ''' Obtiene el BindingList del grdTerms
    ''' </summary>
    Private Function GetBindingList() As ComponentModel.BindingList(Of Core.Pais)
        ' DirectCast throws InvalidCastException if the data source is set to anything other than
        ' a BindingList of Pais.
        Return DirectCast(grdTerms.DataSource, ComponentModel.BindingList(Of Core.Pais))
    End Function

    ''' <summary>
    ''' Configura los grids
    ''' </summary>
    Private Sub ConfigureGrids()
        ' Nombre takes up the remaining width, while Trigrama and Nacionalidad are sized to their
        ' contents.
        _GridHelper.FillSpaceForAColumn(grdTerms, "Nombre")
        _GridHelper.BestFitForAColumn(grdTerms, "Trigrama")
        _GridHelper.BestFitForAColumn(grdTerms, "Nacionalidad")

    End Sub

    ''' <summary>
    ''' Borrar Correcciones (No implementado)
    ''' </summary>
    ''' <exception cref="NotImplementedException"></exception>
    Public Sub DeleteCorrection() Implements IDictionary.DeleteCorrection
        ' This control has no corrections, so each correction operation of the interface throws
        ' NotImplementedException with a localized message.
        Throw New NotImplementedException(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.DeleteCorrection_NotImplementedException))
    End Sub

    ''' <summary>
    ''' Editar Correccion (No implementado)
    ''' </summary>
    ''' <exception cref="NotImplementedException"></exception>
    Public Sub EditCurrentCorrection() Implements IDictionary.EditCurrentCorrection
        Throw New NotImplementedException(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.DeleteCorrection_NotImplementedException))
    End Sub

    ''' <summary>
    ''' Agregar Correccion (No implementado)
    ''' </summary>
    ''' <exception cref="NotImplementedException"></exception>
    Public Sub AddNewCorrection() Implements IDictionary.AddNewCorrection
        Throw New NotImplementedException(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.DeleteCorrection_NotImplementedException))
    End Sub

    ''' <summary>
    ''' A double-click opens the edit dialog for the currently selected row, whichever cell was
    ''' clicked.
    ''' </summary>
    Private Sub grdTerms_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdTerms.CellDoubleClick
        EditCurrentTerm()
    End Sub

End Class
End Namespace
