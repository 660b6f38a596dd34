Namespace DigiIdentidad.EditorDeDiccionarios
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditCountryInfo
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TitleForm = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdAccept = New System.Windows.Forms.Button
        Me.TitleField = New System.Windows.Forms.Label
        Me.txtPais = New System.Windows.Forms.TextBox
        Me.CancelIcon = New System.Windows.Forms.PictureBox
        Me.AcceptIcon = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtNacionalidad = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtTrigrama = New System.Windows.Forms.TextBox
        CType(Me.CancelIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AcceptIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TitleForm
        '
        Me.TitleForm.AutoSize = True
        Me.TitleForm.BackColor = System.Drawing.Color.Transparent
        Me.TitleForm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleForm.ForeColor = System.Drawing.Color.White
        Me.TitleForm.Location = New System.Drawing.Point(12, 9)
        Me.TitleForm.Name = "TitleForm"
        Me.TitleForm.Size = New System.Drawing.Size(41, 13)
        Me.TitleForm.TabIndex = 25
        Me.TitleForm.Text = "Título"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(15, 12)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 27
        Me.cmdCancel.Text = "Cancelar"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdAccept
        '
        Me.cmdAccept.DialogResult = System.Windows.Forms.DialogResult.None
        Me.cmdAccept.Location = New System.Drawing.Point(317, 12)
        Me.cmdAccept.Name = "cmdAccept"
        Me.cmdAccept.Size = New System.Drawing.Size(75, 23)
        Me.cmdAccept.TabIndex = 26
        Me.cmdAccept.Text = "Aceptar"
        Me.cmdAccept.UseVisualStyleBackColor = True
        '
        'TitleField
        '
        Me.TitleField.AutoSize = True
        Me.TitleField.BackColor = System.Drawing.Color.Transparent
        Me.TitleField.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleField.ForeColor = System.Drawing.Color.White
        Me.TitleField.Location = New System.Drawing.Point(131, 47)
        Me.TitleField.Name = "TitleField"
        Me.TitleField.Size = New System.Drawing.Size(0, 13)
        Me.TitleField.TabIndex = 24
        '
        'txtPais
        '
        Me.txtPais.BackColor = System.Drawing.Color.Silver
        Me.txtPais.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPais.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtPais.Location = New System.Drawing.Point(134, 63)
        Me.txtPais.Name = "txtPais"
        Me.txtPais.Size = New System.Drawing.Size(128, 20)
        Me.txtPais.TabIndex = 23
        '
        'CancelIcon
        '
        Me.CancelIcon.BackColor = System.Drawing.Color.Transparent
        Me.CancelIcon.Image = Global.Lorvivex.My.Resources.Resources.LoginCancelIcon
        Me.CancelIcon.Location = New System.Drawing.Point(15, 193)
        Me.CancelIcon.Name = "CancelIcon"
        Me.CancelIcon.Size = New System.Drawing.Size(48, 50)
        Me.CancelIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.CancelIcon.TabIndex = 29
        Me.CancelIcon.TabStop = False
        '
        'AcceptIcon
        '
        Me.AcceptIcon.BackColor = System.Drawing.Color.Transparent
        Me.AcceptIcon.Image = Global.Lorvivex.My.Resources.Resources.LoginAcceptIcon
        Me.AcceptIcon.Location = New System.Drawing.Point(341, 193)
        Me.AcceptIcon.Name = "AcceptIcon"
        Me.AcceptIcon.Size = New System.Drawing.Size(48, 50)
        Me.AcceptIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.AcceptIcon.TabIndex = 28
        Me.AcceptIcon.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(131, 89)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 31
        '
        'txtNacionalidad
        '
        Me.txtNacionalidad.BackColor = System.Drawing.Color.Silver
        Me.txtNacionalidad.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNacionalidad.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtNacionalidad.Location = New System.Drawing.Point(134, 105)
        Me.txtNacionalidad.Name = "txtNacionalidad"
        Me.txtNacionalidad.Size = New System.Drawing.Size(128, 20)
        Me.txtNacionalidad.TabIndex = 30
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(131, 131)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(0, 13)
        Me.Label2.TabIndex = 33
        '
        'txtTrigrama
        '
        Me.txtTrigrama.BackColor = System.Drawing.Color.Silver
        Me.txtTrigrama.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTrigrama.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtTrigrama.Location = New System.Drawing.Point(134, 147)
        Me.txtTrigrama.MaxLength = 3
        Me.txtTrigrama.Name = "txtTrigrama"
        Me.txtTrigrama.Size = New System.Drawing.Size(128, 20)
        Me.txtTrigrama.TabIndex = 32
        '
        'EditCountryInfo
        '
        Me.AcceptButton = Me.cmdAccept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Global.Lorvivex.My.Resources.Resources.promptBackgroundblue
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(401, 245)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtTrigrama)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtNacionalidad)
        Me.Controls.Add(Me.TitleForm)
        Me.Controls.Add(Me.CancelIcon)
        Me.Controls.Add(Me.AcceptIcon)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdAccept)
        Me.Controls.Add(Me.TitleField)
        Me.Controls.Add(Me.txtPais)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "EditCountryInfo"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EditCountryInfo"
        CType(Me.CancelIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AcceptIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents TitleForm As System.Windows.Forms.Label
    Friend WithEvents CancelIcon As System.Windows.Forms.PictureBox
    Friend WithEvents AcceptIcon As System.Windows.Forms.PictureBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdAccept As System.Windows.Forms.Button
    Public WithEvents TitleField As System.Windows.Forms.Label
    Public WithEvents txtPais As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents txtNacionalidad As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents txtTrigrama As System.Windows.Forms.TextBox
End Class
End Namespace
