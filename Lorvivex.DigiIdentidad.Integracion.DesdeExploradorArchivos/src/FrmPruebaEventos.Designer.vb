<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPruebaEventos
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
        Me.btnAccionArchivo = New System.Windows.Forms.Button()
        Me.btnAccionCarpeta = New System.Windows.Forms.Button()
        Me.btnAccionEscaner = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnAccionArchivo
        '
        Me.btnAccionArchivo.Location = New System.Drawing.Point(12, 12)
        Me.btnAccionArchivo.Name = "btnAccionArchivo"
        Me.btnAccionArchivo.Size = New System.Drawing.Size(182, 23)
        Me.btnAccionArchivo.TabIndex = 0
        Me.btnAccionArchivo.Text = "Lanzar Acción Archivo"
        Me.btnAccionArchivo.UseVisualStyleBackColor = True
        '
        'btnAccionCarpeta
        '
        Me.btnAccionCarpeta.Location = New System.Drawing.Point(12, 41)
        Me.btnAccionCarpeta.Name = "btnAccionCarpeta"
        Me.btnAccionCarpeta.Size = New System.Drawing.Size(182, 23)
        Me.btnAccionCarpeta.TabIndex = 1
        Me.btnAccionCarpeta.Text = "Lanzar Acción Carpeta"
        Me.btnAccionCarpeta.UseVisualStyleBackColor = True
        '
        'btnAccionEscaner
        '
        Me.btnAccionEscaner.Location = New System.Drawing.Point(12, 70)
        Me.btnAccionEscaner.Name = "btnAccionEscaner"
        Me.btnAccionEscaner.Size = New System.Drawing.Size(182, 23)
        Me.btnAccionEscaner.TabIndex = 2
        Me.btnAccionEscaner.Text = "Lanzar Acción Escaner"
        Me.btnAccionEscaner.UseVisualStyleBackColor = True
        '
        'FrmPruebaEventos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(206, 105)
        Me.Controls.Add(Me.btnAccionEscaner)
        Me.Controls.Add(Me.btnAccionCarpeta)
        Me.Controls.Add(Me.btnAccionArchivo)
        Me.MaximizeBox = False
        Me.Name = "FrmPruebaEventos"
        Me.Text = "Form1"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnAccionArchivo As System.Windows.Forms.Button
    Friend WithEvents btnAccionCarpeta As System.Windows.Forms.Button
    Friend WithEvents btnAccionEscaner As System.Windows.Forms.Button

End Class
