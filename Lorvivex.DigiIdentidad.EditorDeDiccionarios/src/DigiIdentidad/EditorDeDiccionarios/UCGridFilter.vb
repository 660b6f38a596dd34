Imports Lorvivex.DigiIdentidad.Localization.EditorDeDiccionarios

Namespace DigiIdentidad.EditorDeDiccionarios
''' <summary>
''' Search box under an editor's grid: the rows of RelatedGrid whose first cell does not contain the
''' typed text (case ignored) are hidden, and the first row left is selected. The rows stay bound to
''' the same list, so a row index is still the list index.
''' </summary>
Public Class UCGridFilter
    Inherits UserControl

    ''' <summary>
    ''' The grid to filter. Each editor sets it after InitializeComponent.
    ''' </summary>
    Public Property RelatedGrid As DataGridView

    ''' <summary>
    ''' Run after each filtering, so the editor can lay out its columns again.
    ''' </summary>
    Public Property GridConfigurationFunction As Action

    Private WithEvents txtFilter As TextBox
    Private _Label As Label
    Private lblFilter As Label
    Private picFind As PictureBox

    ''' <summary>
    ''' Caption before the search box; the editors put their own text in it.
    ''' </summary>
    Public ReadOnly Property Label As Label
        Get
            Return _Label
        End Get
    End Property

    Public Sub New()
        picFind = New PictureBox With {.Image = Global.Lorvivex.My.Resources.Find, .SizeMode = PictureBoxSizeMode.Zoom, .Location = New Point(4, 6), .Size = New Size(24, 24)}
        lblFilter = New Label With {.AutoSize = True, .Location = New Point(30, 11), .BackColor = Color.Transparent, .ForeColor = Color.White}
        _Label = New Label With {.AutoSize = True, .Location = New Point(80, 11), .BackColor = Color.Transparent, .ForeColor = Color.White}
        txtFilter = New TextBox With {.Location = New Point(190, 7), .Width = 200, .Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right, .CharacterCasing = CharacterCasing.Upper}
        Me.Controls.AddRange(New Control() {picFind, lblFilter, _Label, txtFilter})
        Me.BackgroundImage = Global.Lorvivex.My.Resources.BlueFilterBGAlter
        Me.BackColor = Color.FromArgb(50, 152, 220)
        Me.Size = New Size(400, 35)

        lblFilter.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCGridFilter_New_Label3Text)
        _Label.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.UCGridFilter_New_LabelText)
    End Sub

    Private Sub txtFilter_TextChanged(sender As Object, e As EventArgs) Handles txtFilter.TextChanged
        If IsNothing(RelatedGrid) Then Exit Sub
        Dim filtro As String = txtFilter.Text.Trim()
        Dim filas As List(Of DataGridViewRow) = RelatedGrid.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).ToList()

        ' The row at the list position of the grid's binding cannot be hidden, so the first match
        ' becomes that row before the others are hidden. With no match that row stays shown.
        Dim manager As CurrencyManager = Nothing
        If RelatedGrid.DataSource IsNot Nothing AndAlso RelatedGrid.BindingContext IsNot Nothing Then
            manager = DirectCast(RelatedGrid.BindingContext(RelatedGrid.DataSource, RelatedGrid.DataMember), CurrencyManager)
        End If
        Dim primera As DataGridViewRow = filas.FirstOrDefault(Function(r) Coincide(r, filtro))
        If primera IsNot Nothing Then
            primera.Visible = True
            RelatedGrid.CurrentCell = primera.Cells(0)
            If manager IsNot Nothing Then manager.Position = primera.Index
        End If

        For Each row As DataGridViewRow In filas
            row.Visible = Coincide(row, filtro) OrElse (manager IsNot Nothing AndAlso row.Index = manager.Position)
        Next

        If GridConfigurationFunction IsNot Nothing Then GridConfigurationFunction.Invoke()
    End Sub

    Private Function Coincide(row As DataGridViewRow, filtro As String) As Boolean
        Dim valor As Object = row.Cells(0).Value
        Return filtro.Length = 0 OrElse (valor IsNot Nothing AndAlso valor.ToString().IndexOf(filtro, StringComparison.CurrentCultureIgnoreCase) >= 0)
    End Function

End Class
End Namespace
