Public Class FrmProgresoDescarga

    ''' <summary>
    ''' Raised by Cancelar, the only way to close this form, since ControlBox is False.
    ''' </summary>
    Public Event descargaCancelada()
    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        RaiseEvent descargaCancelada()
    End Sub


End Class
