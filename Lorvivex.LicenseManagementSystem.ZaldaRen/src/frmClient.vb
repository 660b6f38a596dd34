''' <summary>
''' Diálogo que pide al usuario cómo conseguir la licencia de un producto: usuario y contraseña de
''' cliente, o una clave preactivada, o pedir una demo sin ser cliente (XMLController.ClientCase).
''' </summary>
Public Class frmClient
    Inherits Form

    Private ReadOnly txtUserName As New TextBox With {.Left = 150, .Top = 40, .Width = 220}
    Private ReadOnly txtPassword As New TextBox With {.Left = 150, .Top = 70, .Width = 220, .UseSystemPasswordChar = True}
    Private ReadOnly txtAuthKey As New TextBox With {.Left = 150, .Top = 100, .Width = 220}
    Private ReadOnly chkNotClientButWantADemo As New CheckBox With {.Left = 12, .Top = 130, .Width = 360, .Text = "No soy cliente, quiero probar una demo"}
    Private ReadOnly chkAllowDemo As New CheckBox With {.Left = 12, .Top = 155, .Width = 360, .Text = "Aceptar una licencia demo si no hay otra disponible", .Checked = True}

    Public Sub New(ByVal ProductName As String)
        Text = "Licencia de " & ProductName
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(390, 225)

        Dim cmdOk As New Button With {.Left = 214, .Top = 188, .Width = 75, .Text = "Aceptar", .DialogResult = DialogResult.OK}
        Dim cmdCancel As New Button With {.Left = 295, .Top = 188, .Width = 75, .Text = "Cancelar", .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {
            New Label With {.Left = 12, .Top = 12, .Width = 360, .Text = "No se ha encontrado una licencia de " & ProductName & " para este equipo."},
            New Label With {.Left = 12, .Top = 43, .Width = 135, .Text = "Usuario:"}, txtUserName,
            New Label With {.Left = 12, .Top = 73, .Width = 135, .Text = "Contraseña:"}, txtPassword,
            New Label With {.Left = 12, .Top = 103, .Width = 135, .Text = "Clave preactivada:"}, txtAuthKey,
            chkNotClientButWantADemo, chkAllowDemo, cmdOk, cmdCancel})
        AcceptButton = cmdOk
        CancelButton = cmdCancel
    End Sub

    Public ReadOnly Property ClientUserName As String
        Get
            Return txtUserName.Text.Trim()
        End Get
    End Property

    Public ReadOnly Property ClientPassword As String
        Get
            Return txtPassword.Text
        End Get
    End Property

    Public ReadOnly Property AuthKey As String
        Get
            Return txtAuthKey.Text.Trim()
        End Get
    End Property

    Public ReadOnly Property HaveAnAuthKey As Boolean
        Get
            Return Not String.IsNullOrEmpty(AuthKey)
        End Get
    End Property

    Public ReadOnly Property NotClientButWantADemo As Boolean
        Get
            Return chkNotClientButWantADemo.Checked
        End Get
    End Property

    Public ReadOnly Property AllowDemo As Boolean
        Get
            Return chkAllowDemo.Checked OrElse chkNotClientButWantADemo.Checked
        End Get
    End Property
End Class
