Namespace DigiIdentidad.EditorDeDiccionarios
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CombinationForm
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
        Me.TitleForm = New System.Windows.Forms.Label()
        Me.FlowPanel = New System.Windows.Forms.FlowLayoutPanel()
        CType(Me.CancelIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AcceptIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CancelIcon
        '
        Me.CancelIcon.BackColor = System.Drawing.Color.Transparent
        Me.CancelIcon.Image = Global.Lorvivex.My.Resources.Resources.LoginCancelIcon
        Me.CancelIcon.Location = New System.Drawing.Point(39, 552)
        Me.CancelIcon.Name = "CancelIcon"
        Me.CancelIcon.Size = New System.Drawing.Size(48, 50)
        Me.CancelIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.CancelIcon.TabIndex = 30
        Me.CancelIcon.TabStop = False
        '
        'AcceptIcon
        '
        Me.AcceptIcon.BackColor = System.Drawing.Color.Transparent
        Me.AcceptIcon.Image = Global.Lorvivex.My.Resources.Resources.LoginAcceptIcon
        Me.AcceptIcon.Location = New System.Drawing.Point(752, 552)
        Me.AcceptIcon.Name = "AcceptIcon"
        Me.AcceptIcon.Size = New System.Drawing.Size(48, 50)
        Me.AcceptIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.AcceptIcon.TabIndex = 29
        Me.AcceptIcon.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(425, 579)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 28
        Me.cmdCancel.Text = "Cancelar"
        Me.cmdCancel.UseVisualStyleBackColor = True
        Me.cmdCancel.Visible = False
        '
        'cmdAccept
        '
        Me.cmdAccept.Location = New System.Drawing.Point(344, 579)
        Me.cmdAccept.Name = "cmdAccept"
        Me.cmdAccept.Size = New System.Drawing.Size(75, 23)
        Me.cmdAccept.TabIndex = 27
        Me.cmdAccept.Text = "Aceptar"
        Me.cmdAccept.UseVisualStyleBackColor = True
        Me.cmdAccept.Visible = False
        '
        'TitleForm
        '
        Me.TitleForm.AutoSize = True
        Me.TitleForm.BackColor = System.Drawing.Color.Transparent
        Me.TitleForm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleForm.ForeColor = System.Drawing.Color.White
        Me.TitleForm.Location = New System.Drawing.Point(36, 9)
        Me.TitleForm.Name = "TitleForm"
        Me.TitleForm.Size = New System.Drawing.Size(0, 13)
        Me.TitleForm.TabIndex = 35
        '
        'FlowPanel
        '
        Me.FlowPanel.AutoScroll = True
        Me.FlowPanel.BackColor = System.Drawing.Color.White
        Me.FlowPanel.Location = New System.Drawing.Point(39, 40)
        Me.FlowPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.FlowPanel.Name = "FlowPanel"
        Me.FlowPanel.Size = New System.Drawing.Size(761, 509)
        Me.FlowPanel.TabIndex = 37
        '
        'CombinationForm
        '
        Me.AcceptButton = Me.cmdAccept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Global.Lorvivex.My.Resources.Resources.BlueFilterBG
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(859, 603)
        Me.Controls.Add(Me.FlowPanel)
        Me.Controls.Add(Me.TitleForm)
        Me.Controls.Add(Me.CancelIcon)
        Me.Controls.Add(Me.AcceptIcon)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdAccept)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "CombinationForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Combinador de Diccionarios"
        CType(Me.CancelIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AcceptIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CancelIcon As System.Windows.Forms.PictureBox
    Friend WithEvents AcceptIcon As System.Windows.Forms.PictureBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdAccept As System.Windows.Forms.Button
    Public WithEvents TitleForm As System.Windows.Forms.Label
    Friend WithEvents FlowPanel As System.Windows.Forms.FlowLayoutPanel
End Class
End Namespace
