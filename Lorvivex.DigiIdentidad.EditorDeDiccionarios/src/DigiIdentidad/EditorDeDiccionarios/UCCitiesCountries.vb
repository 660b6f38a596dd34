' Provides an editor control for a city-and-country dictionary shown in a grid. ReloadData must
' run first: it loads the dictionary from CurrentPath, sorts it and binds a BindingList over its
' list to the grid. AddNewTerm, EditCurrentTerm and DelTerm then change entries through modal
' forms and that BindingList, and SaveAs writes the dictionary to a new path. The grid is painted
' by hand with the gradient settings built in the constructor.
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Localization.EditorDeDiccionarios
Namespace DigiIdentidad.EditorDeDiccionarios
Public Class UCCitiesCountries
    Implements IDictionary

    ''' <summary>
    ''' Nothing until ReloadData assigns it; AddNewTerm does nothing while it is Nothing.
    ''' </summary>
    Public Property CurrentDictionary As IDiccionarioCiudadesPaises
    ''' <summary>
    ''' Bound to grdTerms, so its item order is the row order, which AddNewTerm relies on to map
    ''' list indexes to row indexes.
    ''' </summary>
    Public Property CiudadPaisLists As System.ComponentModel.BindingList(Of CiudadPais)
    Public Property CurrentPath As String Implements IDictionary.CurrentPath

    Sub New()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        ' The look and feel is set here, before the grid paints, because paintGrid reads it for
        ' every cell.
        Me.EnhanceLookAndFeel = Me.GetGridLookAndFeel
        UcGridFilter1.RelatedGrid = Me.grdTerms
        UcGridFilter1.Label.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCCitiesCountries_New_UcGridFilter1LabelText)
        Me.Label1.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCCitiesCountries_New_Label1)
    End Sub


    Public Sub AddNewTerm() Implements IDictionary.AddNewTerm
        If IsNothing(CurrentDictionary) Then
            'There is no dictionary open
        Else
            Dim editform As New EditCiudadPaisForm
            editform.TitleForm.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCCitiesCountries_AddNewTerm_editformTitleFormText)
            If editform.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                editform.Dispose()
            Else
                Dim NewCiudad = editform.CurrentValue

                ' Duplicates are judged by the city name alone; a new entry with an existing city
                ' but a different country is still rejected.
                If CurrentDictionary.CiudadesPaises.Where(Function(O) O.Ciudad = NewCiudad.Ciudad).ToList.Count > 0 Then
                    MessageBox.Show(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCCitiesCountries_AddNewTerm_MsgBoxEseelemento))
                    editform.Dispose()
                Else

                    ' A linear scan for the first row that sorts after the new entry keeps the
                    ' sorted order that ReloadData set. For rows A, C, E and a new D, CompareTo is
                    ' negative for A and C, so index stops at 2 and D goes before E.
                    Dim index = 0
                    Do While index < Me.grdTerms.Rows.Count AndAlso CType(Me.grdTerms.Rows(index).DataBoundItem, CiudadPais).CompareTo(NewCiudad) < 0
                        index += 1
                    Loop



                    ' When every row sorts before the new entry, index equals the row count and
                    ' the entry is appended.
                    If index < Me.grdTerms.Rows.Count Then
                        CiudadPaisLists.Insert(index, NewCiudad)
                    Else
                        CiudadPaisLists.Add(NewCiudad)
                    End If
                    ' The row index is looked up again from the list after the insert, since the
                    ' grid rows follow the list order.
                    Dim newCiudadRowIndex = CiudadPaisLists.IndexOf(NewCiudad)


                    Me.grdTerms.Rows(newCiudadRowIndex).Selected = True
                    ' Column sizing is redone after the insert so the columns keep filling the
                    ' grid.
                    ConfigureGrids()
                    Me._GridHelper.ScrollToSelectedRow(Me.grdTerms)
                    editform.Dispose()
                    grdTerms.Refresh()
                    grdTerms.Focus()

                End If
            End If
        End If
    End Sub
    Public Sub DelTerm() Implements IDictionary.DelTerm
        If _GridHelper.ThereIsARowSelected(grdTerms) Then
            Dim frmConfirmacion = New ConfirmationForm
            ' The confirmation shows the first cell of the selected row in upper case.
            frmConfirmacion.SetElement(grdTerms.SelectedRows(0).Cells(0).Value.ToString.ToUpper)
            If frmConfirmacion.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Removing through the BindingList also removes the grid row.
                CiudadPaisLists.Remove(grdTerms.SelectedRows(0).DataBoundItem)
            End If
            frmConfirmacion.Dispose()
        End If
    End Sub
    Public Sub EditCurrentTerm() Implements IDictionary.EditCurrentTerm
        If _GridHelper.ThereIsARowSelected(grdTerms) Then
            Dim currentCiudadPais As CiudadPais = grdTerms.SelectedRows(0).DataBoundItem
            Dim editform As New EditCiudadPaisForm
            editform.TitleForm.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCCitiesCountries_EditCurrentTerm_editformTitleFormText)
            editform.txtCapital.Text = currentCiudadPais.Ciudad
            editform.txtProvincia.Text = currentCiudadPais.Pais

            If editform.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                editform.Dispose()
            Else

                ' The duplicate check runs only when the city name was changed, so saving an entry
                ' with its own unchanged city is allowed.
                If (editform.txtCapital.Text <> currentCiudadPais.Ciudad) And CurrentDictionary.CiudadesPaises.Where(Function(O) O.Ciudad = editform.txtCapital.Text).ToList.Count > 0 Then
                    MessageBox.Show(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCCitiesCountries_AddNewTerm_MsgBoxEseelemento))
                    editform.Dispose()
                Else

                    ' The bound object is edited in place; Refresh then repaints the grid so the
                    ' new text shows.
                    currentCiudadPais.Ciudad = editform.txtCapital.Text
                    currentCiudadPais.Pais = editform.txtProvincia.Text

                    editform.Dispose()
                    grdTerms.Refresh()
                End If
            End If
        End If
    End Sub
    Public Sub ReloadData() Implements IDictionary.ReloadData
        ' A blank or whitespace path is refused with an exception instead of trying to read a
        ' file.
        If String.IsNullOrWhiteSpace(CurrentPath) Then
            Throw New ConstraintException(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCCitiesCountries_ReloadData_ConstraintException))
        Else
            Dim Leido As New DiccionarioCiudadesPaises(CurrentPath)
            ' The loaded dictionary is sorted before being wrapped, so the grid starts in the
            ' order AddNewTerm's insertion scan expects.
            Leido.ForzarCarga()
            CurrentDictionary = Leido
            CurrentDictionary.CiudadesPaises.Sort()
            ' The BindingList constructor wraps the given list rather than copying it, so adds,
            ' inserts and removes made through it reach the dictionary that SaveAs writes.
            CiudadPaisLists = New System.ComponentModel.BindingList(Of CiudadPais)(CurrentDictionary.CiudadesPaises)
            grdTerms.DataSource = CiudadPaisLists
            ConfigureGrids()
        End If
    End Sub
    Public Sub SaveAs(ByVal Path As String) Implements IDictionary.SaveAs
        CurrentDictionary.GuardarComo(Path)
    End Sub
#Region "Private"

    Private EnhanceLookAndFeel As GridConfig

    Private Sub grdTerms_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs)
        paintGrid(sender, e)
    End Sub


    Private Sub paintGrid(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles grdTerms.CellPainting
        Dim grid As DataGridView = CType(sender, DataGridView)

        Dim brush As System.Drawing.Brush

        ' RowIndex -1 is the header row; selected data cells and headers get a bold font, other
        ' cells keep the grid's style.
        If e.RowIndex <> -1 And (e.State And DataGridViewElementStates.Selected) = DataGridViewElementStates.Selected Then
            brush = New Drawing2D.LinearGradientBrush(e.CellBounds, Me.EnhanceLookAndFeel.SelectedRowsBrushColor1, Me.EnhanceLookAndFeel.SelectedRowsBrushColor2, Me.EnhanceLookAndFeel.SelectedRowsBrushGradientMode)
            e.CellStyle.Font = New Font(grid.Font, FontStyle.Bold)
        ElseIf e.RowIndex = -1 Then
            brush = New Drawing2D.LinearGradientBrush(e.CellBounds, Me.EnhanceLookAndFeel.HeaderRowsBrushColor1, Me.EnhanceLookAndFeel.HeaderRowsBrushColor2, Me.EnhanceLookAndFeel.HeaderRowsBrushGradientMode)
            e.CellStyle.Font = New Font(grid.Font, FontStyle.Bold)
        Else
            brush = New Drawing2D.LinearGradientBrush(e.CellBounds, Me.EnhanceLookAndFeel.UnSelectedRowsBrushColor1, Me.EnhanceLookAndFeel.UnSelectedRowsBrushColor2, Me.EnhanceLookAndFeel.UnSelectedRowsBrushGradientMode)
        End If

        ' The background is filled first, then only borders and content are drawn over it, and
        ' Handled stops the grid's default painting from covering the gradient.
        e.Graphics.FillRectangle(brush, e.CellBounds)

        brush.Dispose()

        e.Paint(e.CellBounds, DataGridViewPaintParts.Border Or DataGridViewPaintParts.ContentForeground)

        e.Handled = True

    End Sub

    Private Function GetGridLookAndFeel() As GridConfig
        ' Both selected colors are the same, as are both unselected colors, so those gradients
        ' draw as solid fills; only the header fades from dark gray to gainsboro.
        Dim selectedRowColor As System.Drawing.Color = Color.FromArgb(50, 152, 220)

        Return New GridConfig With {
                                .HeaderRowsBrushColor1 = Color.DarkGray,
                                .HeaderRowsBrushColor2 = Color.Gainsboro,
                                .HeaderRowsBrushGradientMode = Drawing2D.LinearGradientMode.Vertical,
                                .SelectedRowsBrushColor1 = selectedRowColor,
                                .SelectedRowsBrushColor2 = selectedRowColor,
                                .SelectedRowsBrushGradientMode = Drawing2D.LinearGradientMode.Vertical,
                                .UnSelectedRowsBrushColor1 = Color.White,
                                .UnSelectedRowsBrushColor2 = Color.White,
                                .UnSelectedRowsBrushGradientMode = Drawing2D.LinearGradientMode.Vertical
                                }

    End Function

    ''' <summary>
    ''' Called after each rebinding and after an insert so the Ciudad and Pais columns share the
    ''' grid width.
    ''' </summary>
    Private Sub ConfigureGrids()
        With Me._GridHelper
            .FillSpaceForAColumn(Me.grdTerms, "Ciudad")
            .FillSpaceForAColumn(Me.grdTerms, "Pais")
        End With
    End Sub

    Public Sub DeleteCorrection() Implements IDictionary.DeleteCorrection
        Throw New NotImplementedException(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.DeleteCorrection_NotImplementedException))
    End Sub

    Public Sub EditCurrentCorrection() Implements IDictionary.EditCurrentCorrection
        Throw New NotImplementedException(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.DeleteCorrection_NotImplementedException))
    End Sub

    Public Sub AddNewCorrection() Implements IDictionary.AddNewCorrection
        Throw New NotImplementedException(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.DeleteCorrection_NotImplementedException))
    End Sub

#End Region

    ''' <summary>
    ''' Shared by the add, delete and edit methods for the selected-row check and for scrolling to
    ''' the new row.
    ''' </summary>
    Private Property _GridHelper As New GridHelper


    ''' <summary>
    ''' Double-clicking any cell opens the editor for the selected row.
    ''' </summary>
    Private Sub grdTerms_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdTerms.CellDoubleClick
        EditCurrentTerm()
    End Sub
End Class
End Namespace
