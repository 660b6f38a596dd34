<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPrincipal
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPrincipal))
        Me.gpActualizacionAutmatica = New System.Windows.Forms.GroupBox()
        Me.lbDias = New System.Windows.Forms.Label()
        Me.lbComprobarCada = New System.Windows.Forms.Label()
        Me.ndPeriodoEspera = New System.Windows.Forms.NumericUpDown()
        Me.ChkActualizarAutomaticamente = New System.Windows.Forms.CheckBox()
        Me.btnActualizarVersion = New System.Windows.Forms.Button()
        Me.btncomprobarVersion = New System.Windows.Forms.Button()
        Me.txtActualizaciones = New System.Windows.Forms.TextBox()
        Me.btnAbrirPaginaActualizacion = New System.Windows.Forms.Button()
        Me.gpActualizacionAutmatica.SuspendLayout()
        CType(Me.ndPeriodoEspera, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gpActualizacionAutmatica
        '
        Me.gpActualizacionAutmatica.Controls.Add(Me.lbDias)
        Me.gpActualizacionAutmatica.Controls.Add(Me.lbComprobarCada)
        Me.gpActualizacionAutmatica.Controls.Add(Me.ndPeriodoEspera)
        Me.gpActualizacionAutmatica.Controls.Add(Me.ChkActualizarAutomaticamente)
        Me.gpActualizacionAutmatica.Location = New System.Drawing.Point(13, 14)
        Me.gpActualizacionAutmatica.Name = "gpActualizacionAutmatica"
        Me.gpActualizacionAutmatica.Size = New System.Drawing.Size(413, 65)
        Me.gpActualizacionAutmatica.TabIndex = 6
        Me.gpActualizacionAutmatica.TabStop = False
        Me.gpActualizacionAutmatica.Text = "Actualización Automática"
        '
        'lbDias
        '
        Me.lbDias.AutoSize = True
        Me.lbDias.Location = New System.Drawing.Point(156, 43)
        Me.lbDias.Name = "lbDias"
        Me.lbDias.Size = New System.Drawing.Size(28, 13)
        Me.lbDias.TabIndex = 3
        Me.lbDias.Text = "días"
        '
        'lbComprobarCada
        '
        Me.lbComprobarCada.AutoSize = True
        Me.lbComprobarCada.Location = New System.Drawing.Point(15, 43)
        Me.lbComprobarCada.Name = "lbComprobarCada"
        Me.lbComprobarCada.Size = New System.Drawing.Size(85, 13)
        Me.lbComprobarCada.TabIndex = 2
        Me.lbComprobarCada.Text = "Comprobar cada"
        '
        'ndPeriodoEspera
        '
        Me.ndPeriodoEspera.Location = New System.Drawing.Point(110, 40)
        Me.ndPeriodoEspera.Maximum = New Decimal(New Integer() {365, 0, 0, 0})
        Me.ndPeriodoEspera.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.ndPeriodoEspera.Name = "ndPeriodoEspera"
        Me.ndPeriodoEspera.Size = New System.Drawing.Size(37, 20)
        Me.ndPeriodoEspera.TabIndex = 1
        Me.ndPeriodoEspera.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'ChkActualizarAutomaticamente
        '
        Me.ChkActualizarAutomaticamente.AutoSize = True
        Me.ChkActualizarAutomaticamente.Location = New System.Drawing.Point(14, 18)
        Me.ChkActualizarAutomaticamente.Name = "ChkActualizarAutomaticamente"
        Me.ChkActualizarAutomaticamente.Size = New System.Drawing.Size(157, 17)
        Me.ChkActualizarAutomaticamente.TabIndex = 0
        Me.ChkActualizarAutomaticamente.Text = "Actualizar Automáticamente"
        Me.ChkActualizarAutomaticamente.UseVisualStyleBackColor = True
        '
        'btnActualizarVersion
        '
        Me.btnActualizarVersion.Location = New System.Drawing.Point(13, 116)
        Me.btnActualizarVersion.Name = "btnActualizarVersion"
        Me.btnActualizarVersion.Size = New System.Drawing.Size(150, 25)
        Me.btnActualizarVersion.TabIndex = 8
        Me.btnActualizarVersion.Text = "Actualizar Versión"
        Me.btnActualizarVersion.UseVisualStyleBackColor = True
        '
        'btncomprobarVersion
        '
        Me.btncomprobarVersion.Location = New System.Drawing.Point(13, 85)
        Me.btncomprobarVersion.Name = "btncomprobarVersion"
        Me.btncomprobarVersion.Size = New System.Drawing.Size(150, 25)
        Me.btncomprobarVersion.TabIndex = 7
        Me.btncomprobarVersion.Text = "Comprobar Versión"
        Me.btncomprobarVersion.UseVisualStyleBackColor = True
        '
        'txtActualizaciones
        '
        Me.txtActualizaciones.Location = New System.Drawing.Point(168, 85)
        Me.txtActualizaciones.Multiline = True
        Me.txtActualizaciones.Name = "txtActualizaciones"
        Me.txtActualizaciones.Size = New System.Drawing.Size(258, 87)
        Me.txtActualizaciones.TabIndex = 5
        Me.txtActualizaciones.Text = "Haga Click en Comprobar Versión"
        '
        'btnAbrirPaginaActualizacion
        '
        Me.btnAbrirPaginaActualizacion.Location = New System.Drawing.Point(13, 147)
        Me.btnAbrirPaginaActualizacion.Name = "btnAbrirPaginaActualizacion"
        Me.btnAbrirPaginaActualizacion.Size = New System.Drawing.Size(150, 25)
        Me.btnAbrirPaginaActualizacion.TabIndex = 9
        Me.btnAbrirPaginaActualizacion.Text = "Página de Actualización"
        Me.btnAbrirPaginaActualizacion.UseVisualStyleBackColor = True
        '
        'FrmPrincipal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(440, 190)
        Me.Controls.Add(Me.gpActualizacionAutmatica)
        Me.Controls.Add(Me.btnActualizarVersion)
        Me.Controls.Add(Me.btncomprobarVersion)
        Me.Controls.Add(Me.txtActualizaciones)
        Me.Controls.Add(Me.btnAbrirPaginaActualizacion)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FrmPrincipal"
        Me.Text = "DigiIdentidad - Agente de Actualización"
        Me.gpActualizacionAutmatica.ResumeLayout(False)
        Me.gpActualizacionAutmatica.PerformLayout()
        CType(Me.ndPeriodoEspera, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gpActualizacionAutmatica As System.Windows.Forms.GroupBox
    Friend WithEvents lbDias As System.Windows.Forms.Label
    Friend WithEvents lbComprobarCada As System.Windows.Forms.Label
    Friend WithEvents ndPeriodoEspera As System.Windows.Forms.NumericUpDown
    Friend WithEvents ChkActualizarAutomaticamente As System.Windows.Forms.CheckBox
    Friend WithEvents btnActualizarVersion As System.Windows.Forms.Button
    Friend WithEvents btncomprobarVersion As System.Windows.Forms.Button
    Friend WithEvents txtActualizaciones As System.Windows.Forms.TextBox
    Friend WithEvents btnAbrirPaginaActualizacion As System.Windows.Forms.Button

End Class
