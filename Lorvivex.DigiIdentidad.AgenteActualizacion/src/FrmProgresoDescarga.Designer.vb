<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmProgresoDescarga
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmProgresoDescarga))
        Me.pbDescarga = New System.Windows.Forms.ProgressBar()
        Me.lbPorcentaje = New System.Windows.Forms.Label()
        Me.lbEspere = New System.Windows.Forms.Label()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'pbDescarga
        '
        Me.pbDescarga.Location = New System.Drawing.Point(39, 41)
        Me.pbDescarga.Name = "pbDescarga"
        Me.pbDescarga.Size = New System.Drawing.Size(300, 23)
        Me.pbDescarga.TabIndex = 0
        '
        'lbPorcentaje
        '
        Me.lbPorcentaje.AutoSize = True
        Me.lbPorcentaje.Location = New System.Drawing.Point(144, 67)
        Me.lbPorcentaje.Name = "lbPorcentaje"
        Me.lbPorcentaje.Size = New System.Drawing.Size(0, 13)
        Me.lbPorcentaje.TabIndex = 1
        '
        'lbEspere
        '
        Me.lbEspere.AutoSize = True
        Me.lbEspere.Location = New System.Drawing.Point(93, 23)
        Me.lbEspere.Name = "lbEspere"
        Me.lbEspere.Size = New System.Drawing.Size(188, 13)
        Me.lbEspere.TabIndex = 2
        Me.lbEspere.Text = "Espere a que se complete la descarga"
        '
        'btnCancelar
        '
        Me.btnCancelar.Location = New System.Drawing.Point(149, 93)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(75, 23)
        Me.btnCancelar.TabIndex = 3
        Me.btnCancelar.TabStop = False
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'FrmProgresoDescarga
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(382, 139)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.lbEspere)
        Me.Controls.Add(Me.lbPorcentaje)
        Me.Controls.Add(Me.pbDescarga)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FrmProgresoDescarga"
        Me.Text = "DigiIdentidad - Descargando Actualización"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pbDescarga As System.Windows.Forms.ProgressBar
    Friend WithEvents lbPorcentaje As System.Windows.Forms.Label
    Friend WithEvents lbEspere As System.Windows.Forms.Label
    Friend WithEvents btnCancelar As System.Windows.Forms.Button

End Class
