' Stateless helpers that act on a DataGridView passed to each call. They find columns by name to
' set sizing, header text and visibility, and they use the first selected row for reads, scrolling
' and deletion. Methods that read SelectedRows(0) need a selection. ThereIsARowSelected checks for
' one and is used by ScrollToSelectedRow. Drawing suspension is delegated to the control
' extensions and must be paired.
Imports Lorvivex.DigiIdentidad.EditorDeDiccionarios.ExtensionMethods

Namespace DigiIdentidad.EditorDeDiccionarios
Friend Class GridHelper

    Public Sub BestFitForAColumn(grd As DataGridView, column As String)
        grd.Columns(column).AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
    End Sub

    ''' <summary>
    ''' A Nothing list is ignored; DisplayedCells sizes each column only to the rows currently
    ''' visible.
    ''' </summary>
    Public Sub BestFitForColumns(grd As DataGridView, data As List(Of String))
        If Not IsNothing(data) Then
            For Each element In data
                grd.Columns(element).AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
            Next
        End If
    End Sub

    Public Sub FillSpaceForAColumn(grd As DataGridView, column As String)
        grd.Columns(column).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
    End Sub

    Public Sub FillSpaceForColumns(grd As DataGridView, data As List(Of String))
        If Not IsNothing(data) Then
            For Each element In data
                grd.Columns(element).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            Next
        End If
    End Sub


    ''' <summary>
    ''' Needs a List(Of T) data source and a selected row whose index matches its position in the
    ''' list. Clearing DataSource before assigning the same list again makes the grid rebind and
    ''' drop the removed row.
    ''' </summary>
    Public Sub DeleteSelectedRow(Of T)(grd As DataGridView)

        Dim list As List(Of T) = CType(grd.DataSource, List(Of T))
        Dim Indice As Integer = grd.SelectedRows(0).Index

        list.RemoveAt(Indice)

        grd.DataSource = Nothing

        grd.DataSource = list

        ' Selects the row above the deleted one, e.g. deleting index 3 selects row 2; deleting row
        ' 0 selects nothing here.
        If Indice > 0 Then
            grd.Rows(Indice - 1).Selected = True
        End If


    End Sub


    Public Function ThereIsARowSelected(grd As DataGridView) As Boolean

        Return grd.Rows.Count > 0 AndAlso grd.SelectedRows.Count > 0

    End Function


    Public Function ColumnValue(grd As DataGridView, column As String) As Object

        Return grd.SelectedRows(0).Cells(column).Value

    End Function

    ''' <summary>
    ''' Names and new texts pair by position, so newHeaders needs at least as many items; more names
    ''' than columns throws.
    ''' </summary>
    Public Sub ChangeHeaders(grd As DataGridView, headersText As List(Of String), newHeaders As List(Of String))

        If headersText.Count > grd.Columns.Count Then
            Throw New ArgumentException("More textHeaders than columns in the grid", "GridManager")
        End If

        For i As Integer = 0 To headersText.Count - 1
            grd.Columns(headersText(i)).HeaderText = newHeaders(i)
        Next

    End Sub

    Public Sub ChangeHeader(grd As DataGridView, column As String, Text As String)

        grd.Columns(column).HeaderText = Text


    End Sub

    Public Sub HideColumn(grd As DataGridView, column As String)

        grd.Columns(column).Visible = False


    End Sub

    Public Sub HideColumns(grd As DataGridView, columns As List(Of String))

        For Each element In columns

            grd.Columns(element).Visible = False

        Next

    End Sub

    Public Sub ScrollToSelectedRow(grd As DataGridView)

        If ThereIsARowSelected(grd) Then
            grd.FirstDisplayedScrollingRowIndex = grd.SelectedRows(0).Index
        End If

    End Sub

    Public Sub SuspendDrawing(grd As DataGridView)

        grd.SuspendDrawing()
    End Sub

    ''' <summary>
    ''' Pairs with SuspendDrawing; painting resumes and the grid is refreshed.
    ''' </summary>
    Public Sub ResumeDrawing(grd As DataGridView)

        grd.ResumeDrawing()
    End Sub

End Class
End Namespace
