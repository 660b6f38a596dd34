' Edits a DiccionarioGenerico, which maps terms to lists of corrections, through two grids:
' grdTerms shows the sorted keys and grdCorrections shows the corrections of the selected term.
' ReloadData loads the file at CurrentPath and binds grdTerms. Each selection change in grdTerms
' rebuilds grdCorrections from the dictionary. The add, edit and delete actions open an EditForm
' dialog, change the in-memory dictionary, then patch the grid's bound list instead of reloading.
' Nothing reaches disk until SaveAs. CurrentDictionary must be set before any term or correction
' action, because most of them dereference it without checking.
Imports System.Data
Imports Lorvivex.DigiIdentidad.Localization.EditorDeDiccionarios
Imports Lorvivex.DigiIdentidad.Core
Imports System.Windows.Forms

Namespace DigiIdentidad.EditorDeDiccionarios
Public Class UCGenericDictionary

    Inherits UserControl
    Implements IDictionary

    ''' <summary>
    ''' Built in the constructor before InitializeComponent, and read by paintGrid on every cell
    ''' paint, so it has to exist before either grid can paint.
    ''' </summary>
    Private EnhanceLookAndFeel As GridConfig

    ''' <summary>
    ''' Holds every unsaved edit. ReloadData replaces it, and RefreshData and SaveAs need it to be
    ''' non-null.
    ''' </summary>
    Public Property CurrentDictionary As DiccionarioGenerico
    Public Property CurrentPath As String Implements IDictionary.CurrentPath

    Private Property _GridHelper As New GridHelper

#Region "Implemented"

    Public Sub New()
        'This constructor is needed by the designer

        EnhanceLookAndFeel = GetGridLookAndFeel()

        'This call is required by the designer
        InitializeComponent()

        'Agrego el Rel.Grid a ucFilters
        UcGridFilter1.RelatedGrid = grdTerms
        ' ConfigureGrids is handed over as a delegate, so the filter control can reapply the
        ' column layout to grdTerms.
        UcGridFilter1.GridConfigurationFunction = AddressOf ConfigureGrids


        'The texts are taken from the localized resources and set on the controls at run time

        Label1.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCGenericDictionary_New_Label1Text)
        Label2.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCGenericDictionary_New_Label2Text)

    End Sub

    Public Sub ReloadData() Implements IDictionary.ReloadData

        ' A new DiccionarioGenerico is built from CurrentPath and loaded again, so any edits not
        ' yet saved are dropped. A blank or missing path, or a file that does not load, throws
        ' before anything is replaced.
        If (String.IsNullOrWhiteSpace(CurrentPath)) Then Throw New ConstraintException(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCGenericDictionary_ReloadData_ConstraintException))

        ' The loaded dictionary is only assigned once ForzarCarga has returned.
        Dim Leido As New DiccionarioGenerico(CurrentPath)
        Leido.ForzarCarga()
        CurrentDictionary = Leido

        ' Keys are wrapped in CStringItem so the grid gets a "Name" column, which ColumnValue and
        ' ConfigureGrids look up. The sort uses the default string comparer, so "apple", "Zeta",
        ' "banana" bind as apple, banana, Zeta.
        Dim Words As New List(Of CStringItem)
        Dim OrderedKeys As List(Of String) = CurrentDictionary.ObtenerListaDeClaves().ToList()
        OrderedKeys.Sort()
        For Each Word As String In OrderedKeys

            Words.Add(New CStringItem(Word))
        Next
        grdTerms.DataSource = Words

        ' Reapplied after each binding so the Name column fills the width and has a blank header.
        ConfigureGrids()

    End Sub

    ''' <summary>
    ''' Same listing as ReloadData, but built from the dictionary already in memory, so unsaved
    ''' edits are kept. Throws when no dictionary has been set.
    ''' </summary>
    Public Sub RefreshData()

        If IsNothing(CurrentDictionary) Then Throw New ConstraintException(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCGenericDictionary_RefreshData_ConstraintException))

        Dim Words As New List(Of CStringItem)
        Dim OrderedKeys As List(Of String) = CurrentDictionary.ObtenerListaDeClaves().ToList()
        OrderedKeys.Sort()
        For Each Word As String In OrderedKeys

            Words.Add(New CStringItem(Word))
        Next
        grdTerms.DataSource = Words

        ConfigureGrids()

    End Sub

    ''' <summary>
    ''' The dictionary has no rename, so a rename creates the new key, copies the old key's
    ''' corrections into it, then removes the old key.
    ''' </summary>
    Public Sub EditCurrentTerm() Implements IDictionary.EditCurrentTerm

        If _GridHelper.ThereIsARowSelected(grdTerms) Then

            Dim CurrentWord As String = _GridHelper.ColumnValue(grdTerms, "Name")

            Dim NewWord As EditForm = New EditForm()
            NewWord.TitleForm.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCGenericDictionary_EditCurrentTerm_editformTitleFormText)
            NewWord.TitleField.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCGenericDictionary_EditCurrentTerm_editformTitleFormText2)
            NewWord.txtValue.Text = CurrentWord
            If NewWord.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                NewWord.Dispose()
                Exit Sub
            End If

            Dim NewName As String = NewWord.txtValue.Text

            ' An unchanged name exits here. Otherwise the existence check below would report the
            ' term's own key as a duplicate.
            If NewName = CurrentWord Then
                NewWord.Dispose()
                Exit Sub
            End If

            If CurrentDictionary.ExisteClave(NewName) Then
                MessageBox.Show(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCGenericDictionary_EditCurrentTerm_MsgBoxEseElementoYaExiste))
                NewWord.Dispose()
                Exit Sub
            End If

            CurrentDictionary.CrearNuevaClave(NewName)
            ' The corrections are read from CurrentWord before EliminarClave, because afterwards
            ' they would be gone with the key.
            For Each Correction As String In CurrentDictionary.ObtenerListaDeCorrecciones(CurrentWord)
                CurrentDictionary.AnadirNuevaCorreccion(NewName, Correction)
            Next
            CurrentDictionary.EliminarClave(CurrentWord)

            ' Only the cell text changes and the list is not re-sorted, so the renamed term keeps
            ' its old position until the next reload or refresh.
            grdTerms.SelectedRows(0).Cells(0).Value = NewName
            ' Called by hand so grdCorrections is rebuilt for the new key name.
            grdTerms_SelectionChanged(Nothing, Nothing)

            NewWord.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Unlike EditCurrentTerm, this checks for a loaded dictionary, so it works even when the grid
    ''' has no rows.
    ''' </summary>
    Public Sub AddNewTerm() Implements IDictionary.AddNewTerm

        If Not IsNothing(CurrentDictionary) Then

            Dim NewWord As EditForm = New EditForm()
            NewWord.TitleForm.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCGenericDictionary_AddNewTerm_editformTitleFormText)
            NewWord.TitleField.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCGenericDictionary_AddNewTerm_editformTitleFieldText)
            NewWord.txtValue.Text = String.Empty
            If NewWord.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                NewWord.Dispose()
                Exit Sub
            End If

            Dim NewName As String = NewWord.txtValue.Text
            If CurrentDictionary.ExisteClave(NewName) Then
                MessageBox.Show(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCGenericDictionary_EditCurrentTerm_MsgBoxEseElementoYaExiste))
                NewWord.Dispose()
                Exit Sub
            End If

            CurrentDictionary.CrearNuevaClave(NewName)

            Dim NewElement As CStringItem = New CStringItem(NewName)

            ' This is the List(Of CStringItem) bound by ReloadData or RefreshData. The new item is
            ' added and the list is re-sorted in place, which relies on CStringItem being
            ' comparable.
            Dim SortedList As List(Of CStringItem) = grdTerms.DataSource()
            SortedList.Add(NewElement)
            SortedList.Sort()

            ' Clearing DataSource first makes the grid rebind, because assigning the same list
            ' object again would not be seen as a change.
            grdTerms.DataSource = Nothing ' real soluction dint work so...
            grdTerms.DataSource = SortedList

            ' Finds the new item after sorting. For example, adding "bat" to "ant", "cat" gives
            ' index 1, and that row is selected and scrolled into view.
            Dim Index As Integer = SortedList.IndexOf(NewElement)
            grdTerms.Rows(Index).Selected = True

            _GridHelper.ScrollToSelectedRow(grdTerms)

            ConfigureGrids()

            NewWord.Dispose()
            grdTerms.Focus()

        End If

    End Sub

    ''' <summary>
    ''' EditForm serves as a confirmation here: the textbox shows the term but is disabled, and the
    ''' label is shifted 70 pixels left to fit the longer prompt.
    ''' </summary>
    Public Sub DelTerm() Implements IDictionary.DelTerm

        If _GridHelper.ThereIsARowSelected(grdTerms) Then

            Dim WordToDelete As String = _GridHelper.ColumnValue(grdTerms, "Name")

            Dim DeletedWord As EditForm = New EditForm()
            DeletedWord.TitleForm.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCGenericDictionary_DelTerm_editformTitleFormText)
            DeletedWord.TitleField.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCGenericDictionary_DelTerm_editformTitleFieldText)
            With DeletedWord.TitleField
                .Left -= 70
            End With

            DeletedWord.txtValue.Text = WordToDelete
            DeletedWord.txtValue.Enabled = False

            If DeletedWord.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                DeletedWord.Dispose()
                Exit Sub
            End If

            ' The dictionary is changed first, then the helper removes the matching row from the
            ' bound list.
            CurrentDictionary.EliminarClave(WordToDelete)
            _GridHelper.DeleteSelectedRow(Of CStringItem)(grdTerms)

            ConfigureGrids()

            _GridHelper.ScrollToSelectedRow(grdTerms)

            DeletedWord.Dispose()
            grdTerms.Focus()

        End If

    End Sub


    Public Sub EditCurrentCorrection() Implements IDictionary.EditCurrentCorrection

        ' By De Morgan this means both grids have a selected row. Or does not short-circuit, so
        ' both checks always run.
        If Not (Not _GridHelper.ThereIsARowSelected(grdTerms) Or Not _GridHelper.ThereIsARowSelected(grdCorrections)) Then
            Dim CurrentWord As String = _GridHelper.ColumnValue(grdCorrections, "Name")
            Dim CurrentTerm As String = _GridHelper.ColumnValue(grdTerms, "Name")

            Dim NewCorrection As EditForm = New EditForm()
            NewCorrection.TitleForm.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCGenericDictionary_EditCurrentCorrection_editformTitleFormText)
            NewCorrection.TitleField.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCGenericDictionary_AddNewTerm_editformTitleFieldText)
            NewCorrection.txtValue.Text = CurrentWord
            If NewCorrection.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                NewCorrection.Dispose()
                Exit Sub
            End If

            Dim NewName As String = NewCorrection.txtValue.Text
            If NewName = CurrentWord Then
                NewCorrection.Dispose()
                Exit Sub
            End If
            If CurrentDictionary.ObtenerListaDeCorrecciones(CurrentTerm).Contains(NewName) Then
                MessageBox.Show(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCGenericDictionary_EditCurrentCorrection_MsgBoxEsaCorreccion))
                NewCorrection.Dispose()
                Exit Sub
            End If


            ' The new correction is added before the old one is removed. The duplicate check above
            ' has already rejected names already present for the term.
            CurrentDictionary.AnadirNuevaCorreccion(CurrentTerm, NewName)
            CurrentDictionary.EliminarCorreccion(CurrentTerm, CurrentWord)

            ' Only the cell is updated, with no re-sort, the same as a term rename.
            grdCorrections.SelectedRows(0).Cells(0).Value = NewName

            NewCorrection.Dispose()
            grdTerms.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Needs a selected term but does not check CurrentDictionary directly. The duplicate check
    ''' applies only among the corrections of the selected term.
    ''' </summary>
    Public Sub AddNewCorrection() Implements IDictionary.AddNewCorrection

        If _GridHelper.ThereIsARowSelected(grdTerms) Then
            Dim CurrentTerm As String = _GridHelper.ColumnValue(grdTerms, "Name")

            Dim NewCorrection As EditForm = New EditForm()
            NewCorrection.TitleForm.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCGenericDictionary_AddNewCorrection_editformTitleFormText)
            NewCorrection.TitleField.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCGenericDictionary_AddNewCorrection_editformTitleFieldText)
            NewCorrection.txtValue.Text = String.Empty
            If NewCorrection.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                NewCorrection.Dispose()
                Exit Sub
            End If

            Dim NewName As String = NewCorrection.txtValue.Text

            CurrentDictionary.ObtenerListaDeCorrecciones(CurrentTerm)

            If CurrentDictionary.ObtenerListaDeCorrecciones(CurrentTerm).Contains(NewName) Then
                MessageBox.Show(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCGenericDictionary_AddNewCorrection_MsgBoxEsaCorreccion))
                NewCorrection.Dispose()
                Exit Sub
            End If

            ' This change is made before the Try, so it stays in the dictionary even if any grid
            ' step below throws. Exceptions inside the Try are discarded.
            CurrentDictionary.AnadirNuevaCorreccion(CurrentTerm, NewName)

            Try
                Dim NewElement As CStringItem = New CStringItem(NewName)

                ' The bound corrections list is extended and sorted, then rebound through Nothing
                ' for the same reason as in AddNewTerm.
                Dim SortedList As List(Of CStringItem) = grdCorrections.DataSource()
                SortedList.Add(NewElement)
                SortedList.Sort()

                grdCorrections.DataSource = Nothing ' real soluction dint work so...
                grdCorrections.DataSource = SortedList

                ConfigureGrids()

                Dim index As Integer = SortedList.IndexOf(NewElement)
                grdCorrections.Rows(index).Selected = True

                ' Scrolling is only attempted once the list has more than 15 rows.
                If grdCorrections.Rows.Count > 15 Then
                    _GridHelper.ScrollToSelectedRow(grdCorrections)
                End If

                NewCorrection.Dispose()
                ' The index is stored in a String and converted back. Turning the term row's
                ' selection off and on raises grdTerms_SelectionChanged again, which rebinds
                ' grdCorrections from the dictionary.
                Dim AuxStr As String = grdTerms.SelectedRows(0).Index
                grdTerms.Rows(CInt(AuxStr)).Selected = False
                grdTerms.Rows(CInt(AuxStr)).Selected = True
            Catch ex As Exception
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Handles one or several selected corrections. The prompt differs by count, and both cases end
    ''' with a disabled textbox.
    ''' </summary>
    Public Sub DeleteCorrection() Implements IDictionary.DeleteCorrection

        If Not (Not _GridHelper.ThereIsARowSelected(grdTerms) Or Not _GridHelper.ThereIsARowSelected(grdCorrections)) Then

            Dim CurrentWord As String = _GridHelper.ColumnValue(grdCorrections, "Name")
            Dim CurrentTerm As String = _GridHelper.ColumnValue(grdTerms, "Name")

            Dim DeletedCorrection As EditForm = New EditForm()
            DeletedCorrection.TitleForm.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCGenericDictionary_DeleteCorrection_editformTitleFormText)
            ' With one row, the correction is shown in the textbox. With several, the textbox is
            ' hidden and the label is moved 125 pixels left to take its place.
            If grdCorrections.SelectedRows.Count = 1 Then
                DeletedCorrection.TitleField.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCGenericDictionary_DeleteCorrection_editformTitleFieldText)
                DeletedCorrection.txtValue.Text = CurrentWord
                DeletedCorrection.txtValue.Visible = True
                With DeletedCorrection.TitleField
                    .Left -= 70
                End With
            Else
                DeletedCorrection.TitleField.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCGenericDictionary_DeleteCorrection_editformTitleFieldText2)
                DeletedCorrection.txtValue.Visible = False
                With DeletedCorrection.TitleField
                    .Left -= 125
                End With
                DeletedCorrection.txtValue.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCGenericDictionary_DeleteCorrection_editformtxtValueText2)
            End If
            
            DeletedCorrection.txtValue.Enabled = False

            If DeletedCorrection.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                DeletedCorrection.Dispose()
                Exit Sub
            End If

            Dim CorreccionesEliminadas As New List(Of String)

            ' Each selected row's correction is removed from the dictionary, and its name is kept
            ' so the matching grid items can be removed next.
            For Each ElementoSeleccionado As Object In grdCorrections.SelectedRows
                CurrentWord = ElementoSeleccionado.Cells("Name").Value
                CurrentDictionary.EliminarCorreccion(CurrentTerm, CurrentWord)
                CorreccionesEliminadas.Add(CurrentWord)
            Next

            Dim SortedList As List(Of CStringItem) = grdCorrections.DataSource()
            Dim Index As Integer = grdCorrections.SelectedRows(0).Index

            For Each CurrentWord In CorreccionesEliminadas
                ' Single throws if no item, or more than one item, has that name. Add and edit
                ' reject duplicates within a term, so exactly one match is expected.
                Dim ElementToDelete As CStringItem = SortedList.Where(Function(a) a.Name = CurrentWord).Single()
                SortedList.Remove(ElementToDelete)
            Next
            ' Rebinds the trimmed list through Nothing so the grid notices the removals.
            grdCorrections.DataSource = Nothing ' real soluction dint work so...
            grdCorrections.DataSource = SortedList

            ConfigureGrids()
            _GridHelper.ScrollToSelectedRow(grdTerms)

            grdCorrections.Refresh()

            DeletedCorrection.Dispose()
            grdCorrections.Focus()

        End If

    End Sub

    ''' <summary>
    ''' Writes the in-memory dictionary to Path and needs CurrentDictionary to be set.
    ''' </summary>
    Public Sub SaveAs(Path As String) Implements IDictionary.SaveAs
        CurrentDictionary.GuardarComo(Path)
    End Sub

#End Region

#Region "Grid Management"

    Private Sub grdPackages_CellPainting(sender As Object, e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles grdTerms.CellPainting
        Call paintGrid(sender, e)
    End Sub

    Private Sub grdPackageContent_CellPainting(sender As Object, e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles grdCorrections.CellPainting
        Call paintGrid(sender, e)
    End Sub

    ''' <summary>
    ''' Shared owner-draw for both grids. Setting e.Handled stops the default painting, so this
    ''' routine draws the background itself. Its three cases are selected data cells, header cells
    ''' (RowIndex -1), and unselected data cells.
    ''' </summary>
    Private Sub paintGrid(sender As Object, e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)
        Dim Grid As DataGridView
        Grid = CType(sender, DataGridView)
        Dim myBrush As Drawing.Brush

        ' And does not short-circuit. This is harmless here because both operands are plain
        ' comparisons.
        If e.RowIndex <> -1 And (e.State And DataGridViewElementStates.Selected) = DataGridViewElementStates.Selected Then
            myBrush = New Drawing2D.LinearGradientBrush(e.CellBounds, EnhanceLookAndFeel.SelectedRowsBrushColor1, EnhanceLookAndFeel.SelectedRowsBrushColor2, EnhanceLookAndFeel.SelectedRowsBrushGradientMode)
            e.CellStyle.Font = New Drawing.Font(Grid.Font, Drawing.FontStyle.Bold)
        ElseIf e.RowIndex = -1 Then
            myBrush = New Drawing2D.LinearGradientBrush(e.CellBounds, EnhanceLookAndFeel.HeaderRowsBrushColor1, EnhanceLookAndFeel.HeaderRowsBrushColor2, EnhanceLookAndFeel.HeaderRowsBrushGradientMode)
            e.CellStyle.Font = New Drawing.Font(Grid.Font, Drawing.FontStyle.Bold)
        Else
            myBrush = New Drawing2D.LinearGradientBrush(e.CellBounds, EnhanceLookAndFeel.UnSelectedRowsBrushColor1, EnhanceLookAndFeel.UnSelectedRowsBrushColor2, EnhanceLookAndFeel.UnSelectedRowsBrushGradientMode)
        End If
        e.Graphics.FillRectangle(myBrush, e.CellBounds)
        myBrush.Dispose()
        ' Only the border and the content are painted over the gradient. The default background is
        ' skipped so the fill stays visible.
        e.Paint(e.CellBounds, DataGridViewPaintParts.Border Or DataGridViewPaintParts.ContentForeground)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Both selected-row colors are the same and both unselected colors are white, so only the
    ''' header shows an actual gradient, from DarkGray down to Gainsboro.
    ''' </summary>
    Private Function GetGridLookAndFeel() As GridConfig

        Dim selectedRowColor As System.Drawing.Color = System.Drawing.Color.FromArgb(50, 152, 220)


        Return New GridConfig With {.HeaderRowsBrushColor1 = Color.DarkGray,
                                         .HeaderRowsBrushColor2 = Color.Gainsboro,
                                         .HeaderRowsBrushGradientMode = Drawing2D.LinearGradientMode.Vertical,
                                         .SelectedRowsBrushColor1 = selectedRowColor,
                                         .SelectedRowsBrushColor2 = selectedRowColor,
                                         .SelectedRowsBrushGradientMode = Drawing2D.LinearGradientMode.Vertical,
                                         .UnSelectedRowsBrushColor1 = System.Drawing.Color.White,
                                         .UnSelectedRowsBrushColor2 = Color.White,
                                         .UnSelectedRowsBrushGradientMode = Drawing2D.LinearGradientMode.Vertical}


    End Function

    ''' <summary>
    ''' Makes the Name column of each grid fill the width and sets its header to a single space. The
    ''' column only exists once a grid is bound, so this runs after each binding.
    ''' </summary>
    Private Sub ConfigureGrids()
        _GridHelper.FillSpaceForAColumn(grdTerms, "Name")
        _GridHelper.ChangeHeader(grdTerms, "Name", " ")

        _GridHelper.FillSpaceForAColumn(grdCorrections, "Name")
        _GridHelper.ChangeHeader(grdCorrections, "Name", " ")
    End Sub

    ''' <summary>
    ''' Rebuilds grdCorrections in the dictionary's own order, with no sort. Needs CurrentDictionary
    ''' to be set whenever grdTerms has a selected row.
    ''' </summary>
    Private Sub grdTerms_SelectionChanged(sender As Object, e As System.EventArgs) Handles grdTerms.SelectionChanged
        If _GridHelper.ThereIsARowSelected(grdTerms) Then

            Dim SelectedRowValue As Object = _GridHelper.ColumnValue(grdTerms, "Name")

            Dim SelectedWordCorrections As List(Of String) = CurrentDictionary.ObtenerListaDeCorrecciones(SelectedRowValue)

            Dim Corrections As New List(Of CStringItem)

            For Each Correction As Object In SelectedWordCorrections
                Corrections.Add(New CStringItem(Correction))
            Next

            grdCorrections.DataSource = Corrections

        End If
    End Sub

    Private Sub grdTerms_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdTerms.CellDoubleClick
        EditCurrentTerm()
    End Sub

    Private Sub grdCorrections_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdCorrections.CellDoubleClick
        EditCurrentCorrection()
    End Sub

    ''' <summary>
    ''' Jump-to-letter search: non-letter keys and empty grids are ignored.
    ''' </summary>
    Private Sub grdTerms_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles grdTerms.KeyPress

        Dim Grid As DataGridView
        Grid = CType(sender, DataGridView)

        If Grid.Rows.Count = 0 Then Exit Sub
        If Not Char.IsLetter(e.KeyChar) Then Exit Sub

        ' Always searches from the first row and compares case-insensitively under the invariant
        ' culture. With rows "Apple" and "banana", pressing "B" selects banana, and pressing it
        ' again stays on the first match.
        For i As Integer = 0 To Grid.Rows.Count - 1
            If Grid.Rows(i).Cells(0).Value.ToString.StartsWith(e.KeyChar.ToString, True, Globalization.CultureInfo.InvariantCulture) Then
                Grid.Rows(i).Cells(0).Selected = True
                Exit Sub
            End If
        Next

    End Sub

#End Region

End Class
End Namespace
