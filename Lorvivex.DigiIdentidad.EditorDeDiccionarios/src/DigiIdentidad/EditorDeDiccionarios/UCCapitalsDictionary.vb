' A user control for editing a list of city and province pairs that is loaded from a file path and
' shown in the grid grdTerms. ReloadData must run first: it reads the dictionary at CurrentPath,
' sorts its CiudadesProvincias list and wraps it in the BindingList that becomes the grid's data
' source. AddNewTerm, EditCurrentTerm and DelTerm each work on that binding list or its bound
' objects through modal forms, and SaveAs writes the dictionary out through GuardarComo. Cell
' painting is handled here with gradient brushes, and the three correction operations throw
' NotImplementedException.
Imports System.ComponentModel
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Localization
Imports ResX = Lorvivex.DigiIdentidad.Localization.EditorDeDiccionarios.LocalizeResourcesDictionaryEditor

Namespace DigiIdentidad.EditorDeDiccionarios
Public Class UCCapitalsDictionary
    Implements IDictionary
    ''' <summary>
    ''' Built once when the control is created; paintGrid reads its header, selected and unselected
    ''' brush settings for every cell it paints.
    ''' </summary>
    Dim EnhanceLookAndFeel As GridConfig = GetGridLookAndFeel()
    ''' <summary>
    ''' Set only by ReloadData, so it stays Nothing until that has run.
    ''' </summary>
    Dim _CurrentDictionary As IDiccionarioCiudadesProvincias

    Dim _CapitalLists As BindingList(Of CiudadProvincia)
    Dim _CurrentPath As String
    Public Property CurrentDictionary() As IDiccionarioCiudadesProvincias
        Get
            Return _CurrentDictionary
        End Get
        Set(value As IDiccionarioCiudadesProvincias)
            _CurrentDictionary = value
        End Set
    End Property

    Public Property CapitalLists() As System.ComponentModel.BindingList(Of CiudadProvincia)
        Get
            Return _CapitalLists
        End Get
        Set(value As System.ComponentModel.BindingList(Of CiudadProvincia))
            _CapitalLists = value
        End Set
    End Property

    Public Property CurrentPath() As String Implements IDictionary.CurrentPath
        Get
            Return _CurrentPath
        End Get
        Set(value As String)
            _CurrentPath = value
        End Set
    End Property
    Private WithEvents _GridHelper As New GridHelper
    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Links the filter control to grdTerms before its label text is set from resources.
        UcGridFilter1.RelatedGrid = grdTerms
        ' Add any initialization after the InitializeComponent() call.
        UcGridFilter1.Label.Text = ResX.GetString(ResourceKeysDictioraryEditor.UCCapitalsDictionary_UcGridFilter1LabelText)
        Label1.Text = ResX.GetString(ResourceKeysDictioraryEditor.UCCapitalsDictionary_New_Label1)
    End Sub
    Public Sub ReloadData() Implements IDictionary.ReloadData

        ' CurrentPath must be set before reloading, or a ConstraintException is thrown and nothing
        ' is loaded.
        If String.IsNullOrWhiteSpace(CurrentPath) Then
            Throw New ConstraintException(ResX.GetString(ResourceKeysDictioraryEditor.UCCapitalsDictionary_ReloadData_ConstraintException))
        End If
        Dim Leido As New DiccionarioCiudadesProvincias(CurrentPath)
        Leido.ForzarCarga()
        CurrentDictionary = Leido

        ' The list is sorted before binding because AddNewTerm finds its insert position with a
        ' scan that assumes the rows are in ascending CompareTo order.
        CurrentDictionary.CiudadesProvincias.Sort()
        ' The BindingList(Of T) constructor wraps the list it is given instead of copying it, so
        ' adds and removes through CapitalLists change the list returned by CiudadesProvincias.
        CapitalLists = New BindingList(Of CiudadProvincia)(CurrentDictionary.CiudadesProvincias)
        grdTerms.DataSource = CapitalLists
        ' Runs after the data source is set, since it looks up the grid columns by the names
        ' Nombre and Provincia.
        ConfigureGrids()
    End Sub
    Public Sub DelTerm() Implements IDictionary.DelTerm
        ' With no selected row this does nothing; the confirmation form shows the first cell of
        ' the selected row in upper case.
        If _GridHelper.ThereIsARowSelected(grdTerms) = True Then
            Dim FrmConfirmacion As New ConfirmationForm()
            FrmConfirmacion.SetElement(grdTerms.SelectedRows(0).Cells(0).Value.ToString.ToUpper)

            If FrmConfirmacion.ShowDialog() = DialogResult.OK Then
                ' The bound object is removed from the binding list, which also drops its row from
                ' the grid.
                CapitalLists.Remove(DirectCast(grdTerms.SelectedRows(0).DataBoundItem, CiudadProvincia))
            End If
            FrmConfirmacion.Dispose()

        End If
    End Sub

    Public Sub AddNewTerm() Implements IDictionary.AddNewTerm
        ' If no dictionary has been loaded, nothing happens and no form is shown.
        If Not IsNothing(CurrentDictionary) Then
            Dim NewTerm As CiudadProvincia

            Dim EditForm As New EditCapProvForm()
            EditForm.TitleForm.Text = ResX.GetString(ResourceKeysDictioraryEditor.UCCitiesCountries_AddNewTerm_editformTitleFormText)
            If EditForm.ShowDialog <> DialogResult.OK Then
                EditForm.Dispose()
                Exit Sub
            Else
                NewTerm = EditForm.CurrentValue
                ' Duplicates are detected by Nombre alone, so a city already present under a
                ' different province is still rejected.
                Dim element_found = CurrentDictionary.CiudadesProvincias.Where(Function(f) f.Nombre = NewTerm.Nombre).ToList()
                If element_found.Count > 0 Then
                    MessageBox.Show(ResX.GetString(ResourceKeysDictioraryEditor.EditCurrentTerm_MsgBoxEseElementoYaExiste))
                    EditForm.Dispose()
                    Return
                End If
            End If
            Dim Pos_Insert = 0

            ' Linear scan for the first row whose item is not less than the new term; for rows A,
            ' C, E and a new D, the scan passes 0 and 1 and stops at 2, so D is inserted at index
            ' 2.
            While (Pos_Insert < grdTerms.Rows.Count) AndAlso (DirectCast(grdTerms.Rows(Pos_Insert).DataBoundItem, CiudadProvincia).CompareTo(NewTerm) < 0)
                Pos_Insert = Pos_Insert + 1
            End While

            ' When the scan runs past the last row, the new term belongs at the end and is
            ' appended instead.
            If Pos_Insert < grdTerms.Rows.Count Then
                CapitalLists.Insert(Pos_Insert, NewTerm)
            Else
                CapitalLists.Add(NewTerm)
            End If

            ' The index is read back from the binding list after the insert so that the matching
            ' grid row can be selected and scrolled into view.
            Dim NewIndex = CapitalLists.IndexOf(NewTerm)
            grdTerms.Rows(NewIndex).Selected = True
            ConfigureGrids()
            _GridHelper.ScrollToSelectedRow(grdTerms)
            EditForm.Dispose()
            grdTerms.Refresh()
            grdTerms.Focus()
        End If
    End Sub

    Public Sub EditCurrentTerm() Implements IDictionary.EditCurrentTerm
        ' Does nothing without a selected row; the edit form starts with the current name and
        ' province.
        If _GridHelper.ThereIsARowSelected(grdTerms) Then
            Dim CapitalValue As CiudadProvincia = DirectCast(grdTerms.SelectedRows(0).DataBoundItem, CiudadProvincia)
            Dim EditForm As New EditCapProvForm()
            EditForm.TitleForm.Text = ResX.GetString(ResourceKeysDictioraryEditor.UCCitiesCountries_EditCurrentTerm_editformTitleFormText)
            EditForm.txtCapital.Text = CapitalValue.Nombre
            EditForm.txtProvincia.Text = CapitalValue.Provincia
            If EditForm.ShowDialog <> DialogResult.OK Then
                EditForm.Dispose()
                Exit Sub
            Else
                ' The duplicate check applies only when the name changed, so keeping the same name
                ' with a new province is allowed.
                If EditForm.txtCapital.Text <> CapitalValue.Nombre And CurrentDictionary.CiudadesProvincias.Where(Function(f) f.Nombre = EditForm.txtCapital.Text).ToList().Count > 0 Then
                    MessageBox.Show(ResX.GetString(ResourceKeysDictioraryEditor.EditCurrentTerm_MsgBoxEseElementoYaExiste))
                    EditForm.Dispose()
                    Exit Sub
                End If
                ' The bound object is changed in place and is not moved to a new sorted position;
                ' grdTerms.Refresh afterwards redraws the row with the new values.
                CapitalValue.Nombre = EditForm.txtCapital.Text
                CapitalValue.Provincia = EditForm.txtProvincia.Text
            End If
            EditForm.Dispose()
            grdTerms.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Needs a loaded dictionary; if ReloadData has not run, CurrentDictionary is Nothing and this
    ''' call fails.
    ''' </summary>
    Public Sub SaveAs(Path As String) Implements IDictionary.SaveAs
        CurrentDictionary.GuardarComo(Path)
    End Sub

    Private Sub grdTerms_CellPainting(sender As Object, e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles grdTerms.CellPainting
        paintGrid(sender, e)
    End Sub

    Private Sub paintGrid(sender As Object, e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)
        ' se agrega soporte para multiples tipos de grill variando el uso del determinado atributo
        Dim Grid As DataGridView = DirectCast(sender, DataGridView)
        Dim MyBrush As Brush
        ' Selected data rows get the selection gradient, the header row (index -1) gets the header
        ' gradient, and every other cell gets the unselected gradient; bold text is used for the
        ' first two.
        If (e.RowIndex <> -1) And ((e.State And DataGridViewElementStates.Selected) = DataGridViewElementStates.Selected) Then
            MyBrush = New Drawing2D.LinearGradientBrush(e.CellBounds, EnhanceLookAndFeel.SelectedRowsBrushColor1, EnhanceLookAndFeel.SelectedRowsBrushColor2, EnhanceLookAndFeel.SelectedRowsBrushGradientMode)
            e.CellStyle.Font = New Font(Grid.Font, FontStyle.Bold)
        ElseIf e.RowIndex = -1 Then
            MyBrush = New Drawing2D.LinearGradientBrush(e.CellBounds, EnhanceLookAndFeel.HeaderRowsBrushColor1, EnhanceLookAndFeel.HeaderRowsBrushColor2, EnhanceLookAndFeel.HeaderRowsBrushGradientMode)
            e.CellStyle.Font = New Font(Grid.Font, FontStyle.Bold)
        Else
            MyBrush = New Drawing2D.LinearGradientBrush(e.CellBounds, EnhanceLookAndFeel.UnSelectedRowsBrushColor1, EnhanceLookAndFeel.UnSelectedRowsBrushColor2, EnhanceLookAndFeel.UnSelectedRowsBrushGradientMode)
        End If
        ' The background is filled first, then only the border and content foreground are drawn
        ' over it, and Handled stops the default painting from covering the gradient.
        e.Graphics.FillRectangle(MyBrush, e.CellBounds)
        MyBrush.Dispose()
        e.Paint(e.CellBounds, DataGridViewPaintParts.Border Or DataGridViewPaintParts.ContentForeground)
        e.Handled = True
    End Sub
    Private Function GetGridLookAndFeel() As GridConfig
        ' Both selected-row colors are the same, as are both unselected ones, so those gradients
        ' paint as solid fills.
        Dim SRSelectedColor As Color = Color.FromArgb(50, 152, 220)
        Return New GridConfig() With {.HeaderRowsBrushColor1 = Color.DarkGray, .HeaderRowsBrushColor2 = Color.Gainsboro, .HeaderRowsBrushGradientMode = Drawing2D.LinearGradientMode.Vertical, .SelectedRowsBrushColor1 = SRSelectedColor, .SelectedRowsBrushColor2 = SRSelectedColor, .SelectedRowsBrushGradientMode = Drawing2D.LinearGradientMode.Vertical, .UnSelectedRowsBrushColor1 = Color.White, .UnSelectedRowsBrushColor2 = Color.White, .UnSelectedRowsBrushGradientMode = Drawing2D.LinearGradientMode.Vertical}
    End Function

    Private Function GetBindingList() As BindingList(Of CiudadProvincia)
        ' Returns the grid's data source as a binding list; any other data source type raises an
        ' InvalidCastException.
        Return DirectCast(grdTerms.DataSource, BindingList(Of CiudadProvincia))
    End Function

    Private Sub ConfigureGrids()
        _GridHelper.FillSpaceForAColumn(grdTerms, "Nombre")
        _GridHelper.FillSpaceForAColumn(grdTerms, "Provincia")
        ' Both columns are set to share the free width, and the Nombre column is shown under the
        ' header "Capital".
        _GridHelper.ChangeHeader(grdTerms, "Nombre", "Capital")
    End Sub

    ''' <summary>
    ''' Correction editing is not supported by this dictionary type; this method and the two after
    ''' it throw with the same localized message.
    ''' </summary>
    Public Sub DeleteCorrection() Implements IDictionary.DeleteCorrection
        Throw New NotImplementedException(ResX.GetString(ResourceKeysDictioraryEditor.DeleteCorrection_NotImplementedException))
    End Sub

    Public Sub EditCurrentCorrection() Implements IDictionary.EditCurrentCorrection
        Throw New NotImplementedException(ResX.GetString(ResourceKeysDictioraryEditor.DeleteCorrection_NotImplementedException))
    End Sub

    Public Sub AddNewCorrection() Implements IDictionary.AddNewCorrection
        Throw New NotImplementedException(ResX.GetString(ResourceKeysDictioraryEditor.DeleteCorrection_NotImplementedException))
    End Sub

    Private Sub grdTerms_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdTerms.CellDoubleClick
        ' A double-click runs the same edit path as EditCurrentTerm, based on the selected row.
        EditCurrentTerm()
    End Sub
End Class
End Namespace
