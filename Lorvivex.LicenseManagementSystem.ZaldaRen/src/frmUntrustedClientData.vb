Imports Lorvivex.LicenseManagementSystem.ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Contracts

''' <summary>
''' Diálogo que pide los datos de quien activa una clave preactivada (XMLController.RetrieveUnthrustedClientData).
''' </summary>
Public Class frmUntrustedClientData
    Inherits Form

    Private ReadOnly txtName As New TextBox With {.Left = 130, .Top = 12, .Width = 240}
    Private ReadOnly txtCIF As New TextBox With {.Left = 130, .Top = 42, .Width = 240}
    Private ReadOnly txtEmail As New TextBox With {.Left = 130, .Top = 72, .Width = 240}
    Private ReadOnly txtPhone As New TextBox With {.Left = 130, .Top = 102, .Width = 240}

    Public Sub New()
        Text = "Datos del titular de la licencia"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(390, 175)

        Dim cmdOk As New Button With {.Left = 214, .Top = 138, .Width = 75, .Text = "Aceptar", .DialogResult = DialogResult.OK}
        Dim cmdCancel As New Button With {.Left = 295, .Top = 138, .Width = 75, .Text = "Cancelar", .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {
            New Label With {.Left = 12, .Top = 15, .Width = 115, .Text = "Nombre:"}, txtName,
            New Label With {.Left = 12, .Top = 45, .Width = 115, .Text = "CIF/NIF:"}, txtCIF,
            New Label With {.Left = 12, .Top = 75, .Width = 115, .Text = "Correo:"}, txtEmail,
            New Label With {.Left = 12, .Top = 105, .Width = 115, .Text = "Teléfono:"}, txtPhone,
            cmdOk, cmdCancel})
        AcceptButton = cmdOk
        CancelButton = cmdCancel
    End Sub

    Public ReadOnly Property CurrentItem As POCOUntrustedclients
        Get
            Return New POCOUntrustedclients With {.Name = txtName.Text.Trim(), .CIF = txtCIF.Text.Trim(), .Email = txtEmail.Text.Trim(), .Phone = txtPhone.Text.Trim()}
        End Get
    End Property
End Class
