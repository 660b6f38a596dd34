Option Explicit On
Option Strict On

Namespace DigiIdentidad.EditorDeDiccionarios
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCCapitalsDictionary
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
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.grdTerms = New System.Windows.Forms.DataGridView()
        Me.pnlPackagesTitle = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.UcGridFilter1 = New Lorvivex.DigiIdentidad.EditorDeDiccionarios.UCGridFilter()
        CType(Me.grdTerms, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPackagesTitle.SuspendLayout()
        Me.SuspendLayout()
        '
        'grdTerms
        '
        Me.grdTerms.AllowUserToAddRows = False
        Me.grdTerms.AllowUserToDeleteRows = False
        Me.grdTerms.AllowUserToResizeColumns = False
        Me.grdTerms.AllowUserToResizeRows = False
        Me.grdTerms.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(220, Byte), Integer))
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdTerms.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.grdTerms.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdTerms.DefaultCellStyle = DataGridViewCellStyle4
        Me.grdTerms.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdTerms.Location = New System.Drawing.Point(0, 28)
        Me.grdTerms.MultiSelect = False
        Me.grdTerms.Name = "grdTerms"
        Me.grdTerms.ReadOnly = True
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdTerms.RowHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.grdTerms.RowHeadersVisible = False
        Me.grdTerms.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grdTerms.Size = New System.Drawing.Size(737, 599)
        Me.grdTerms.TabIndex = 6
        '
        'pnlPackagesTitle
        '
        Me.pnlPackagesTitle.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.pnlPackagesTitle.Controls.Add(Me.Label1)
        Me.pnlPackagesTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlPackagesTitle.Location = New System.Drawing.Point(0, 0)
        Me.pnlPackagesTitle.Name = "pnlPackagesTitle"
        Me.pnlPackagesTitle.Size = New System.Drawing.Size(737, 28)
        Me.pnlPackagesTitle.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(10, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 0
        '
        'UcGridFilter1
        '
        Me.UcGridFilter1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.UcGridFilter1.GridConfigurationFunction = Nothing
        Me.UcGridFilter1.Location = New System.Drawing.Point(0, 627)
        Me.UcGridFilter1.Name = "UcGridFilter1"
        Me.UcGridFilter1.RelatedGrid = Nothing
        Me.UcGridFilter1.Size = New System.Drawing.Size(737, 35)
        Me.UcGridFilter1.TabIndex = 7
        '
        'UCCapitalsDictionary
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grdTerms)
        Me.Controls.Add(Me.UcGridFilter1)
        Me.Controls.Add(Me.pnlPackagesTitle)
        Me.Name = "UCCapitalsDictionary"
        Me.Size = New System.Drawing.Size(737, 662)
        CType(Me.grdTerms, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPackagesTitle.ResumeLayout(False)
        Me.pnlPackagesTitle.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grdTerms As System.Windows.Forms.DataGridView
    Friend WithEvents pnlPackagesTitle As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents UcGridFilter1 As Lorvivex.DigiIdentidad.EditorDeDiccionarios.UCGridFilter

End Class
End Namespace
