Namespace DigiIdentidad.EditorDeDiccionarios
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCGenericDictionary
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.pnlPackagesContent = New System.Windows.Forms.Panel()
        Me.grdTerms = New System.Windows.Forms.DataGridView()
        Me.pnlPackagesTitle = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.UcGridFilter1 = New Lorvivex.DigiIdentidad.EditorDeDiccionarios.UCGridFilter()
        Me.pnlPackageContent = New System.Windows.Forms.Panel()
        Me.grdCorrections = New System.Windows.Forms.DataGridView()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.pnlPackagesContent.SuspendLayout()
        CType(Me.grdTerms, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPackagesTitle.SuspendLayout()
        Me.pnlPackageContent.SuspendLayout()
        CType(Me.grdCorrections, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.pnlPackagesContent)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.pnlPackageContent)
        Me.SplitContainer1.Size = New System.Drawing.Size(843, 610)
        Me.SplitContainer1.SplitterDistance = 402
        Me.SplitContainer1.TabIndex = 1
        '
        'pnlPackagesContent
        '
        Me.pnlPackagesContent.Controls.Add(Me.grdTerms)
        Me.pnlPackagesContent.Controls.Add(Me.pnlPackagesTitle)
        Me.pnlPackagesContent.Controls.Add(Me.UcGridFilter1)
        Me.pnlPackagesContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPackagesContent.Location = New System.Drawing.Point(0, 0)
        Me.pnlPackagesContent.Name = "pnlPackagesContent"
        Me.pnlPackagesContent.Size = New System.Drawing.Size(402, 610)
        Me.pnlPackagesContent.TabIndex = 1
        '
        'grdTerms
        '
        Me.grdTerms.AllowUserToAddRows = False
        Me.grdTerms.AllowUserToDeleteRows = False
        Me.grdTerms.AllowUserToResizeColumns = False
        Me.grdTerms.AllowUserToResizeRows = False
        Me.grdTerms.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(220, Byte), Integer))
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdTerms.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle12
        Me.grdTerms.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdTerms.DefaultCellStyle = DataGridViewCellStyle13
        Me.grdTerms.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdTerms.Location = New System.Drawing.Point(0, 28)
        Me.grdTerms.MultiSelect = False
        Me.grdTerms.Name = "grdTerms"
        Me.grdTerms.ReadOnly = True
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdTerms.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.grdTerms.RowHeadersVisible = False
        Me.grdTerms.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grdTerms.Size = New System.Drawing.Size(402, 547)
        Me.grdTerms.TabIndex = 2
        '
        'pnlPackagesTitle
        '
        Me.pnlPackagesTitle.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.pnlPackagesTitle.Controls.Add(Me.Label1)
        Me.pnlPackagesTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlPackagesTitle.Location = New System.Drawing.Point(0, 0)
        Me.pnlPackagesTitle.Name = "pnlPackagesTitle"
        Me.pnlPackagesTitle.Size = New System.Drawing.Size(402, 28)
        Me.pnlPackagesTitle.TabIndex = 1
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
        Me.UcGridFilter1.Location = New System.Drawing.Point(0, 575)
        Me.UcGridFilter1.Name = "UcGridFilter1"
        Me.UcGridFilter1.RelatedGrid = Nothing
        Me.UcGridFilter1.Size = New System.Drawing.Size(402, 35)
        Me.UcGridFilter1.TabIndex = 3
        '
        'pnlPackageContent
        '
        Me.pnlPackageContent.Controls.Add(Me.grdCorrections)
        Me.pnlPackageContent.Controls.Add(Me.Panel4)
        Me.pnlPackageContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPackageContent.Location = New System.Drawing.Point(0, 0)
        Me.pnlPackageContent.Name = "pnlPackageContent"
        Me.pnlPackageContent.Size = New System.Drawing.Size(437, 610)
        Me.pnlPackageContent.TabIndex = 1
        '
        'grdCorrections
        '
        Me.grdCorrections.AllowUserToAddRows = False
        Me.grdCorrections.AllowUserToDeleteRows = False
        Me.grdCorrections.AllowUserToResizeRows = False
        Me.grdCorrections.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(220, Byte), Integer))
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdCorrections.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.grdCorrections.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdCorrections.DefaultCellStyle = DataGridViewCellStyle8
        Me.grdCorrections.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdCorrections.Location = New System.Drawing.Point(0, 28)
        Me.grdCorrections.Name = "grdCorrections"
        Me.grdCorrections.ReadOnly = True
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdCorrections.RowHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.grdCorrections.RowHeadersVisible = False
        Me.grdCorrections.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grdCorrections.Size = New System.Drawing.Size(437, 582)
        Me.grdCorrections.TabIndex = 3
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.Panel4.Controls.Add(Me.Label2)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(437, 28)
        Me.Panel4.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(10, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(0, 13)
        Me.Label2.TabIndex = 1
        '
        'UCGenericDictionary
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "UCGenericDictionary"
        Me.Size = New System.Drawing.Size(843, 610)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.pnlPackagesContent.ResumeLayout(False)
        CType(Me.grdTerms, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPackagesTitle.ResumeLayout(False)
        Me.pnlPackagesTitle.PerformLayout()
        Me.pnlPackageContent.ResumeLayout(False)
        CType(Me.grdCorrections, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlPackagesContent As System.Windows.Forms.Panel
    Friend WithEvents grdTerms As System.Windows.Forms.DataGridView
    Friend WithEvents pnlPackagesTitle As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlPackageContent As System.Windows.Forms.Panel
    Friend WithEvents grdCorrections As System.Windows.Forms.DataGridView
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents UcGridFilter1 As Lorvivex.DigiIdentidad.EditorDeDiccionarios.UCGridFilter

End Class
End Namespace
