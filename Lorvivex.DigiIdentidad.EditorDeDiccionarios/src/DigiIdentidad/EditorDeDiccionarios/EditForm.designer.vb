Namespace DigiIdentidad.EditorDeDiccionarios
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditForm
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
        Me.TitleField = New System.Windows.Forms.Label()
        Me.txtValue = New System.Windows.Forms.TextBox()
        Me.TitleForm = New System.Windows.Forms.Label()
        Me.CancelIcon = New System.Windows.Forms.PictureBox()
        Me.AcceptIcon = New System.Windows.Forms.PictureBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdAccept = New System.Windows.Forms.Button()
        CType(Me.CancelIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AcceptIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TitleField
        '
        Me.TitleField.AutoSize = True
        Me.TitleField.BackColor = System.Drawing.Color.Transparent
        Me.TitleField.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleField.ForeColor = System.Drawing.Color.White
        Me.TitleField.Location = New System.Drawing.Point(153, 92)
        Me.TitleField.Name = "TitleField"
        Me.TitleField.Size = New System.Drawing.Size(0, 13)
        Me.TitleField.TabIndex = 17
        '
        'txtValue
        '
        Me.txtValue.BackColor = System.Drawing.Color.Silver
        Me.txtValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtValue.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtValue.Location = New System.Drawing.Point(118, 108)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(158, 20)
        Me.txtValue.TabIndex = 16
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
        Me.TitleForm.TabIndex = 18
        Me.TitleForm.Text = "Título"
        '
        'CancelIcon
        '
        Me.CancelIcon.BackColor = System.Drawing.Color.Transparent
        Me.CancelIcon.Image = Global.Lorvivex.My.Resources.Resources.LoginCancelIcon
        Me.CancelIcon.Location = New System.Drawing.Point(12, 187)
        Me.CancelIcon.Name = "CancelIcon"
        Me.CancelIcon.Size = New System.Drawing.Size(48, 50)
        Me.CancelIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.CancelIcon.TabIndex = 22
        Me.CancelIcon.TabStop = False
        '
        'AcceptIcon
        '
        Me.AcceptIcon.BackColor = System.Drawing.Color.Transparent
        Me.AcceptIcon.Image = Global.Lorvivex.My.Resources.Resources.LoginAcceptIcon
        Me.AcceptIcon.Location = New System.Drawing.Point(340, 187)
        Me.AcceptIcon.Name = "AcceptIcon"
        Me.AcceptIcon.Size = New System.Drawing.Size(48, 50)
        Me.AcceptIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.AcceptIcon.TabIndex = 21
        Me.AcceptIcon.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(12, 14)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 20
        Me.cmdCancel.Text = "Cancelar"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdAccept
        '
        Me.cmdAccept.Location = New System.Drawing.Point(313, 14)
        Me.cmdAccept.Name = "cmdAccept"
        Me.cmdAccept.Size = New System.Drawing.Size(75, 23)
        Me.cmdAccept.TabIndex = 19
        Me.cmdAccept.Text = "Aceptar"
        Me.cmdAccept.UseVisualStyleBackColor = True
        '
        'EditForm
        '
        Me.AcceptButton = Me.cmdAccept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Global.Lorvivex.My.Resources.Resources.promptBackgroundblue
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(397, 245)
        Me.Controls.Add(Me.TitleForm)
        Me.Controls.Add(Me.CancelIcon)
        Me.Controls.Add(Me.AcceptIcon)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdAccept)
        Me.Controls.Add(Me.TitleField)
        Me.Controls.Add(Me.txtValue)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "EditForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EditTerm"
        CType(Me.CancelIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AcceptIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CancelIcon As System.Windows.Forms.PictureBox
    Friend WithEvents AcceptIcon As System.Windows.Forms.PictureBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdAccept As System.Windows.Forms.Button
    Public WithEvents TitleField As System.Windows.Forms.Label
    Public WithEvents TitleForm As System.Windows.Forms.Label
    Public WithEvents txtValue As System.Windows.Forms.TextBox
End Class
End Namespace
