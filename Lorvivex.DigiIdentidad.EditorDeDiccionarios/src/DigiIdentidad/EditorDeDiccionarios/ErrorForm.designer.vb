Namespace DigiIdentidad.EditorDeDiccionarios
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ErrorForm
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
        Me.cmdAccept = New System.Windows.Forms.Button()
        Me.AcceptIcon = New System.Windows.Forms.PictureBox()
        Me.ErrorText = New System.Windows.Forms.Label()
        Me.ExceptionMessage = New System.Windows.Forms.RichTextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.AcceptIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TitleForm
        '
        Me.TitleForm.AutoSize = True
        Me.TitleForm.BackColor = System.Drawing.Color.Transparent
        Me.TitleForm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleForm.ForeColor = System.Drawing.Color.White
        Me.TitleForm.Location = New System.Drawing.Point(12, 10)
        Me.TitleForm.Name = "TitleForm"
        Me.TitleForm.Size = New System.Drawing.Size(41, 13)
        Me.TitleForm.TabIndex = 43
        Me.TitleForm.Text = "Título"
        '
        'cmdAccept
        '
        Me.cmdAccept.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdAccept.Location = New System.Drawing.Point(375, 5)
        Me.cmdAccept.Name = "cmdAccept"
        Me.cmdAccept.Size = New System.Drawing.Size(75, 23)
        Me.cmdAccept.TabIndex = 44
        Me.cmdAccept.Text = "Aceptar"
        Me.cmdAccept.UseVisualStyleBackColor = True
        '
        'AcceptIcon
        '
        Me.AcceptIcon.BackColor = System.Drawing.Color.Transparent
        Me.AcceptIcon.Image = Global.Lorvivex.My.Resources.Resources.LoginAcceptIcon
        Me.AcceptIcon.Location = New System.Drawing.Point(402, 246)
        Me.AcceptIcon.Name = "AcceptIcon"
        Me.AcceptIcon.Size = New System.Drawing.Size(48, 50)
        Me.AcceptIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.AcceptIcon.TabIndex = 45
        Me.AcceptIcon.TabStop = False
        '
        'ErrorText
        '
        Me.ErrorText.AutoSize = True
        Me.ErrorText.BackColor = System.Drawing.Color.Transparent
        Me.ErrorText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ErrorText.ForeColor = System.Drawing.Color.White
        Me.ErrorText.Location = New System.Drawing.Point(12, 45)
        Me.ErrorText.Name = "ErrorText"
        Me.ErrorText.Size = New System.Drawing.Size(91, 13)
        Me.ErrorText.TabIndex = 46
        Me.ErrorText.Text = "Texto del Error"
        '
        'ExceptionMessage
        '
        Me.ExceptionMessage.Location = New System.Drawing.Point(15, 160)
        Me.ExceptionMessage.Name = "ExceptionMessage"
        Me.ExceptionMessage.Size = New System.Drawing.Size(381, 138)
        Me.ExceptionMessage.TabIndex = 47
        Me.ExceptionMessage.Text = ""
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(12, 143)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(170, 13)
        Me.Label1.TabIndex = 48
        Me.Label1.Text = "Información técnica del error"
        '
        'ErrorForm
        '
        Me.AcceptButton = Me.cmdAccept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Global.Lorvivex.My.Resources.Resources.promptBackgroundblue
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(457, 310)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ExceptionMessage)
        Me.Controls.Add(Me.ErrorText)
        Me.Controls.Add(Me.TitleForm)
        Me.Controls.Add(Me.AcceptIcon)
        Me.Controls.Add(Me.cmdAccept)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "ErrorForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ErrorForm"
        CType(Me.AcceptIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents TitleForm As System.Windows.Forms.Label
    Friend WithEvents AcceptIcon As System.Windows.Forms.PictureBox
    Friend WithEvents cmdAccept As System.Windows.Forms.Button
    Public WithEvents ErrorText As System.Windows.Forms.Label
    Friend WithEvents ExceptionMessage As System.Windows.Forms.RichTextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
End Class
End Namespace
