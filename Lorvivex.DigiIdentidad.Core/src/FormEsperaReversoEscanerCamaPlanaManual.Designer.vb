<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class FormEsperaReversoEscanerCamaPlanaManual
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
        Me.BtnAceptar = New System.Windows.Forms.Button
        Me.PBImage = New System.Windows.Forms.PictureBox
        Me.lbMensaje = New System.Windows.Forms.Label
        CType(Me.PBImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtnAceptar
        '
        Me.BtnAceptar.Location = New System.Drawing.Point(99, 239)
        Me.BtnAceptar.Name = "BtnAceptar"
        Me.BtnAceptar.Size = New System.Drawing.Size(103, 40)
        Me.BtnAceptar.TabIndex = 0
        Me.BtnAceptar.Text = "Aceptar"
        Me.BtnAceptar.UseVisualStyleBackColor = True
        '
        'PBImage
        '
        Me.PBImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PBImage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PBImage.Location = New System.Drawing.Point(0, 0)
        Me.PBImage.Name = "PBImage"
        Me.PBImage.Size = New System.Drawing.Size(300, 300)
        Me.PBImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PBImage.TabIndex = 4
        Me.PBImage.TabStop = False
        '
        'lbMensaje
        '
        Me.lbMensaje.BackColor = System.Drawing.Color.Transparent
        Me.lbMensaje.Location = New System.Drawing.Point(6, 203)
        Me.lbMensaje.Name = "lbMensaje"
        Me.lbMensaje.Size = New System.Drawing.Size(288, 29)
        Me.lbMensaje.TabIndex = 1
        Me.lbMensaje.Text = "Pulse Aceptar para digitalizar el reverso del documento"
        Me.lbMensaje.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'FormEsperaReversoEscanerCamaPlanaManual
        '
        Me.AcceptButton = Me.BtnAceptar
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(300, 300)
        Me.ControlBox = False
        Me.Controls.Add(Me.lbMensaje)
        Me.Controls.Add(Me.BtnAceptar)
        Me.Controls.Add(Me.PBImage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormEsperaReversoEscanerCamaPlanaManual"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FormEsperaReversoEscanerCamaPlanaManual"
        Me.TopMost = True
        CType(Me.PBImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnAceptar As System.Windows.Forms.Button
    Friend WithEvents PBImage As System.Windows.Forms.PictureBox
    Friend WithEvents lbMensaje As System.Windows.Forms.Label
End Class
