Namespace DigiIdentidad.EditorDeDiccionarios
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCActionOverDictionary
    Inherits System.Windows.Forms.UserControl

    'UserControl reemplaza a Dispose para limpiar la lista de componentes.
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
        Me.chkMakeAction = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'chkMakeAction
        '
        Me.chkMakeAction.AutoSize = True
        Me.chkMakeAction.BackColor = System.Drawing.Color.Transparent
        Me.chkMakeAction.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMakeAction.ForeColor = System.Drawing.Color.White
        Me.chkMakeAction.Location = New System.Drawing.Point(13, 7)
        Me.chkMakeAction.Name = "chkMakeAction"
        Me.chkMakeAction.Size = New System.Drawing.Size(75, 21)
        Me.chkMakeAction.TabIndex = 0
        Me.chkMakeAction.Text = "LABEL"
        Me.chkMakeAction.UseVisualStyleBackColor = False
        '
        'UCActionOverDictionary
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Controls.Add(Me.chkMakeAction)
        Me.Margin = New System.Windows.Forms.Padding(1)
        Me.Name = "UCActionOverDictionary"
        Me.Size = New System.Drawing.Size(733, 35)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkMakeAction As System.Windows.Forms.CheckBox

End Class
End Namespace
