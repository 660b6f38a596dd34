Namespace DigiIdentidad.EditorDeDiccionarios
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfirmationForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CancelIcon = New System.Windows.Forms.PictureBox()
        Me.AcceptIcon = New System.Windows.Forms.PictureBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdAccept = New System.Windows.Forms.Button()
        Me.TitleField = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Elemento = New System.Windows.Forms.Label()
        CType(Me.CancelIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AcceptIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CancelIcon
        '
        Me.CancelIcon.BackColor = System.Drawing.Color.Transparent
        Me.CancelIcon.Image = Global.Lorvivex.My.Resources.Resources.LoginCancelIcon
        Me.CancelIcon.Location = New System.Drawing.Point(12, 187)
        Me.CancelIcon.Name = "CancelIcon"
        Me.CancelIcon.Size = New System.Drawing.Size(48, 50)
        Me.CancelIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.CancelIcon.TabIndex = 26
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
        Me.AcceptIcon.TabIndex = 25
        Me.AcceptIcon.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(2, 6)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 24
        Me.cmdCancel.Text = "Cancelar"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdAccept
        '
        Me.cmdAccept.Location = New System.Drawing.Point(303, 4)
        Me.cmdAccept.Name = "cmdAccept"
        Me.cmdAccept.Size = New System.Drawing.Size(75, 23)
        Me.cmdAccept.TabIndex = 23
        Me.cmdAccept.Text = "Aceptar"
        Me.cmdAccept.UseVisualStyleBackColor = True
        '
        'TitleField
        '
        Me.TitleField.AutoSize = True
        Me.TitleField.BackColor = System.Drawing.Color.Transparent
        Me.TitleField.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleField.ForeColor = System.Drawing.Color.White
        Me.TitleField.Location = New System.Drawing.Point(68, 86)
        Me.TitleField.Name = "TitleField"
        Me.TitleField.Size = New System.Drawing.Size(0, 13)
        Me.TitleField.TabIndex = 27
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(68, 112)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 28
        '
        'Elemento
        '
        Me.Elemento.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Elemento.AutoSize = True
        Me.Elemento.BackColor = System.Drawing.Color.Transparent
        Me.Elemento.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Elemento.ForeColor = System.Drawing.Color.White
        Me.Elemento.Location = New System.Drawing.Point(163, 148)
        Me.Elemento.Name = "Elemento"
        Me.Elemento.Size = New System.Drawing.Size(0, 13)
        Me.Elemento.TabIndex = 29
        '
        'ConfirmationForm
        '
        Me.AcceptButton = Me.cmdAccept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Global.Lorvivex.My.Resources.Resources.promptBackgroundblue
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(397, 245)
        Me.Controls.Add(Me.Elemento)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TitleField)
        Me.Controls.Add(Me.CancelIcon)
        Me.Controls.Add(Me.AcceptIcon)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdAccept)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "ConfirmationForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ConfirmationForm"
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
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Elemento As System.Windows.Forms.Label
End Class
End Namespace
