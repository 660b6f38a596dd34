Namespace DigiIdentidad.EditorDeDiccionarios
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectDictionary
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
        Me.TitleForm = New System.Windows.Forms.Label()
        Me.CancelIcon = New System.Windows.Forms.PictureBox()
        Me.AcceptIcon = New System.Windows.Forms.PictureBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdAccept = New System.Windows.Forms.Button()
        Me.TitleField = New System.Windows.Forms.Label()
        Me.CmbDiccionarios = New System.Windows.Forms.ComboBox()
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
        Me.TitleForm.Location = New System.Drawing.Point(8, 8)
        Me.TitleForm.Name = "TitleForm"
        Me.TitleForm.Size = New System.Drawing.Size(41, 13)
        Me.TitleForm.TabIndex = 39
        Me.TitleForm.Text = "Título"
        '
        'CancelIcon
        '
        Me.CancelIcon.BackColor = System.Drawing.Color.Transparent
        Me.CancelIcon.Image = Global.Lorvivex.My.Resources.Resources.LoginCancelIcon
        Me.CancelIcon.Location = New System.Drawing.Point(-1, 191)
        Me.CancelIcon.Name = "CancelIcon"
        Me.CancelIcon.Size = New System.Drawing.Size(48, 50)
        Me.CancelIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.CancelIcon.TabIndex = 43
        Me.CancelIcon.TabStop = False
        '
        'AcceptIcon
        '
        Me.AcceptIcon.BackColor = System.Drawing.Color.Transparent
        Me.AcceptIcon.Image = Global.Lorvivex.My.Resources.Resources.LoginAcceptIcon
        Me.AcceptIcon.Location = New System.Drawing.Point(331, 190)
        Me.AcceptIcon.Name = "AcceptIcon"
        Me.AcceptIcon.Size = New System.Drawing.Size(48, 50)
        Me.AcceptIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.AcceptIcon.TabIndex = 42
        Me.AcceptIcon.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(11, 11)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 41
        Me.cmdCancel.Text = "Cancelar"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdAccept
        '
        Me.cmdAccept.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdAccept.Location = New System.Drawing.Point(313, 11)
        Me.cmdAccept.Name = "cmdAccept"
        Me.cmdAccept.Size = New System.Drawing.Size(75, 23)
        Me.cmdAccept.TabIndex = 40
        Me.cmdAccept.Text = "Aceptar"
        Me.cmdAccept.UseVisualStyleBackColor = True
        '
        'TitleField
        '
        Me.TitleField.AutoSize = True
        Me.TitleField.BackColor = System.Drawing.Color.Transparent
        Me.TitleField.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleField.ForeColor = System.Drawing.Color.White
        Me.TitleField.Location = New System.Drawing.Point(84, 81)
        Me.TitleField.Name = "TitleField"
        Me.TitleField.Size = New System.Drawing.Size(71, 13)
        Me.TitleField.TabIndex = 44
        Me.TitleField.Text = "Diccionario"
        '
        'CmbDiccionarios
        '
        Me.CmbDiccionarios.BackColor = System.Drawing.Color.Silver
        Me.CmbDiccionarios.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbDiccionarios.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.CmbDiccionarios.FormattingEnabled = True
        Me.CmbDiccionarios.Location = New System.Drawing.Point(87, 98)
        Me.CmbDiccionarios.Name = "CmbDiccionarios"
        Me.CmbDiccionarios.Size = New System.Drawing.Size(232, 21)
        Me.CmbDiccionarios.TabIndex = 45
        '
        'SelectDictionary
        '
        Me.AcceptButton = Me.cmdAccept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Global.Lorvivex.My.Resources.Resources.promptBackgroundblue
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(401, 248)
        Me.Controls.Add(Me.CmbDiccionarios)
        Me.Controls.Add(Me.TitleField)
        Me.Controls.Add(Me.TitleForm)
        Me.Controls.Add(Me.CancelIcon)
        Me.Controls.Add(Me.AcceptIcon)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdAccept)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "SelectDictionary"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SelectDictionary"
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
    Friend WithEvents CmbDiccionarios As System.Windows.Forms.ComboBox


End Class
End Namespace
