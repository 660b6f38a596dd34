Namespace DigiIdentidad.EditorDeDiccionarios
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.MainCitiesCountryEditor = New Lorvivex.DigiIdentidad.EditorDeDiccionarios.UCCitiesCountries()
        Me.MainCapitalsDictionaryEditor = New Lorvivex.DigiIdentidad.EditorDeDiccionarios.UCCapitalsDictionary()
        Me.MainCountriesDictionaryEditor = New Lorvivex.DigiIdentidad.EditorDeDiccionarios.UCCountriesDictionary()
        Me.MainGenericDictionaryEditor = New Lorvivex.DigiIdentidad.EditorDeDiccionarios.UCGenericDictionary()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.PnlLorvivexactions = New System.Windows.Forms.Panel()
        Me.CmdListUnpairedCountries = New System.Windows.Forms.Button()
        Me.CmdCombineDicc = New System.Windows.Forms.Button()
        Me.CmdRemoveSpaces = New System.Windows.Forms.Button()
        Me.txtChar2 = New System.Windows.Forms.TextBox()
        Me.txtChar1 = New System.Windows.Forms.TextBox()
        Me.CmdMassiveCorrection = New System.Windows.Forms.Button()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.pnlLeft = New System.Windows.Forms.Panel()
        Me.CmdSaveClient = New System.Windows.Forms.Button()
        Me.CmdLoadClient = New System.Windows.Forms.Button()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.CmdAcercaDe = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CmdSave = New System.Windows.Forms.Button()
        Me.CmdDeleteCorrection = New System.Windows.Forms.Button()
        Me.CmdAddTerm = New System.Windows.Forms.Button()
        Me.CmdAddCorrection = New System.Windows.Forms.Button()
        Me.CmdDeleteTerm = New System.Windows.Forms.Button()
        Me.CmdEditTerm = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.cmdLoad = New System.Windows.Forms.Button()
        Me.CmdEditCorrection = New System.Windows.Forms.Button()
        Me.pnlMain.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.PnlLorvivexactions.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.pnlLeft.SuspendLayout()
        Me.Panel6.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.Panel3)
        Me.pnlMain.Controls.Add(Me.PnlLorvivexactions)
        Me.pnlMain.Controls.Add(Me.Panel4)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(207, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(821, 762)
        Me.pnlMain.TabIndex = 2
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(126, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.Panel3.Controls.Add(Me.MainCitiesCountryEditor)
        Me.Panel3.Controls.Add(Me.MainCapitalsDictionaryEditor)
        Me.Panel3.Controls.Add(Me.MainCountriesDictionaryEditor)
        Me.Panel3.Controls.Add(Me.MainGenericDictionaryEditor)
        Me.Panel3.Controls.Add(Me.Panel5)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(611, 762)
        Me.Panel3.TabIndex = 3
        '
        'MainCitiesCountryEditor
        '
        Me.MainCitiesCountryEditor.CiudadPaisLists = Nothing
        Me.MainCitiesCountryEditor.CurrentDictionary = Nothing
        Me.MainCitiesCountryEditor.CurrentPath = Nothing
        Me.MainCitiesCountryEditor.Location = New System.Drawing.Point(17, 545)
        Me.MainCitiesCountryEditor.Name = "MainCitiesCountryEditor"
        Me.MainCitiesCountryEditor.Size = New System.Drawing.Size(341, 182)
        Me.MainCitiesCountryEditor.TabIndex = 7
        '
        'MainCapitalsDictionaryEditor
        '
        Me.MainCapitalsDictionaryEditor.CapitalLists = Nothing
        Me.MainCapitalsDictionaryEditor.CurrentDictionary = Nothing
        Me.MainCapitalsDictionaryEditor.CurrentPath = Nothing
        Me.MainCapitalsDictionaryEditor.Location = New System.Drawing.Point(17, 364)
        Me.MainCapitalsDictionaryEditor.Name = "MainCapitalsDictionaryEditor"
        Me.MainCapitalsDictionaryEditor.Size = New System.Drawing.Size(329, 161)
        Me.MainCapitalsDictionaryEditor.TabIndex = 6
        '
        'MainCountriesDictionaryEditor
        '
        Me.MainCountriesDictionaryEditor.BackColor = System.Drawing.Color.CadetBlue
        Me.MainCountriesDictionaryEditor.CountriesList = Nothing
        Me.MainCountriesDictionaryEditor.CurrentDictionary = Nothing
        Me.MainCountriesDictionaryEditor.CurrentPath = Nothing
        Me.MainCountriesDictionaryEditor.Location = New System.Drawing.Point(17, 181)
        Me.MainCountriesDictionaryEditor.Name = "MainCountriesDictionaryEditor"
        Me.MainCountriesDictionaryEditor.Size = New System.Drawing.Size(329, 161)
        Me.MainCountriesDictionaryEditor.TabIndex = 5
        Me.MainCountriesDictionaryEditor.Visible = False
        '
        'MainGenericDictionaryEditor
        '
        Me.MainGenericDictionaryEditor.CurrentDictionary = Nothing
        Me.MainGenericDictionaryEditor.CurrentPath = Nothing
        Me.MainGenericDictionaryEditor.Location = New System.Drawing.Point(17, 7)
        Me.MainGenericDictionaryEditor.Name = "MainGenericDictionaryEditor"
        Me.MainGenericDictionaryEditor.Size = New System.Drawing.Size(329, 161)
        Me.MainGenericDictionaryEditor.TabIndex = 4
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(126, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel5.Location = New System.Drawing.Point(0, 752)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(611, 10)
        Me.Panel5.TabIndex = 3
        '
        'PnlLorvivexactions
        '
        Me.PnlLorvivexactions.BackColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(126, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.PnlLorvivexactions.Controls.Add(Me.CmdListUnpairedCountries)
        Me.PnlLorvivexactions.Controls.Add(Me.CmdCombineDicc)
        Me.PnlLorvivexactions.Controls.Add(Me.CmdRemoveSpaces)
        Me.PnlLorvivexactions.Controls.Add(Me.txtChar2)
        Me.PnlLorvivexactions.Controls.Add(Me.txtChar1)
        Me.PnlLorvivexactions.Controls.Add(Me.CmdMassiveCorrection)
        Me.PnlLorvivexactions.Controls.Add(Me.Panel8)
        Me.PnlLorvivexactions.Dock = System.Windows.Forms.DockStyle.Right
        Me.PnlLorvivexactions.Location = New System.Drawing.Point(611, 0)
        Me.PnlLorvivexactions.Name = "PnlLorvivexactions"
        Me.PnlLorvivexactions.Size = New System.Drawing.Size(200, 762)
        Me.PnlLorvivexactions.TabIndex = 5
        '
        'CmdListUnpairedCountries
        '
        Me.CmdListUnpairedCountries.BackColor = System.Drawing.SystemColors.Control
        Me.CmdListUnpairedCountries.BackgroundImage = CType(resources.GetObject("CmdListUnpairedCountries.BackgroundImage"), System.Drawing.Image)
        Me.CmdListUnpairedCountries.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CmdListUnpairedCountries.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.CmdListUnpairedCountries.FlatAppearance.BorderSize = 0
        Me.CmdListUnpairedCountries.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Red
        Me.CmdListUnpairedCountries.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CmdListUnpairedCountries.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdListUnpairedCountries.ForeColor = System.Drawing.Color.White
        Me.CmdListUnpairedCountries.Image = Global.Lorvivex.My.Resources.Resources.text
        Me.CmdListUnpairedCountries.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CmdListUnpairedCountries.Location = New System.Drawing.Point(37, 698)
        Me.CmdListUnpairedCountries.Name = "CmdListUnpairedCountries"
        Me.CmdListUnpairedCountries.Size = New System.Drawing.Size(132, 52)
        Me.CmdListUnpairedCountries.TabIndex = 35
        Me.CmdListUnpairedCountries.Text = "Script"
        Me.CmdListUnpairedCountries.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdListUnpairedCountries.UseVisualStyleBackColor = True
        '
        'CmdCombineDicc
        '
        Me.CmdCombineDicc.BackColor = System.Drawing.SystemColors.Control
        Me.CmdCombineDicc.BackgroundImage = CType(resources.GetObject("CmdCombineDicc.BackgroundImage"), System.Drawing.Image)
        Me.CmdCombineDicc.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CmdCombineDicc.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.CmdCombineDicc.FlatAppearance.BorderSize = 0
        Me.CmdCombineDicc.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Red
        Me.CmdCombineDicc.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CmdCombineDicc.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdCombineDicc.ForeColor = System.Drawing.Color.White
        Me.CmdCombineDicc.Image = Global.Lorvivex.My.Resources.Resources.text
        Me.CmdCombineDicc.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CmdCombineDicc.Location = New System.Drawing.Point(37, 232)
        Me.CmdCombineDicc.Name = "CmdCombineDicc"
        Me.CmdCombineDicc.Size = New System.Drawing.Size(132, 52)
        Me.CmdCombineDicc.TabIndex = 34
        Me.CmdCombineDicc.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdCombineDicc.UseVisualStyleBackColor = True
        '
        'CmdRemoveSpaces
        '
        Me.CmdRemoveSpaces.BackColor = System.Drawing.SystemColors.Control
        Me.CmdRemoveSpaces.BackgroundImage = CType(resources.GetObject("CmdRemoveSpaces.BackgroundImage"), System.Drawing.Image)
        Me.CmdRemoveSpaces.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CmdRemoveSpaces.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.CmdRemoveSpaces.FlatAppearance.BorderSize = 0
        Me.CmdRemoveSpaces.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Red
        Me.CmdRemoveSpaces.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CmdRemoveSpaces.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdRemoveSpaces.ForeColor = System.Drawing.Color.White
        Me.CmdRemoveSpaces.Image = Global.Lorvivex.My.Resources.Resources.text
        Me.CmdRemoveSpaces.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CmdRemoveSpaces.Location = New System.Drawing.Point(37, 158)
        Me.CmdRemoveSpaces.Name = "CmdRemoveSpaces"
        Me.CmdRemoveSpaces.Size = New System.Drawing.Size(132, 52)
        Me.CmdRemoveSpaces.TabIndex = 33
        Me.CmdRemoveSpaces.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdRemoveSpaces.UseVisualStyleBackColor = True
        '
        'txtChar2
        '
        Me.txtChar2.BackColor = System.Drawing.Color.Silver
        Me.txtChar2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtChar2.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtChar2.Location = New System.Drawing.Point(106, 55)
        Me.txtChar2.MaxLength = 1
        Me.txtChar2.Name = "txtChar2"
        Me.txtChar2.Size = New System.Drawing.Size(63, 20)
        Me.txtChar2.TabIndex = 32
        '
        'txtChar1
        '
        Me.txtChar1.BackColor = System.Drawing.Color.Silver
        Me.txtChar1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtChar1.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtChar1.Location = New System.Drawing.Point(37, 55)
        Me.txtChar1.MaxLength = 1
        Me.txtChar1.Name = "txtChar1"
        Me.txtChar1.Size = New System.Drawing.Size(63, 20)
        Me.txtChar1.TabIndex = 31
        '
        'CmdMassiveCorrection
        '
        Me.CmdMassiveCorrection.BackColor = System.Drawing.SystemColors.Control
        Me.CmdMassiveCorrection.BackgroundImage = CType(resources.GetObject("CmdMassiveCorrection.BackgroundImage"), System.Drawing.Image)
        Me.CmdMassiveCorrection.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CmdMassiveCorrection.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.CmdMassiveCorrection.FlatAppearance.BorderSize = 0
        Me.CmdMassiveCorrection.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Red
        Me.CmdMassiveCorrection.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CmdMassiveCorrection.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdMassiveCorrection.ForeColor = System.Drawing.Color.White
        Me.CmdMassiveCorrection.Image = Global.Lorvivex.My.Resources.Resources.text
        Me.CmdMassiveCorrection.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CmdMassiveCorrection.Location = New System.Drawing.Point(37, 81)
        Me.CmdMassiveCorrection.Name = "CmdMassiveCorrection"
        Me.CmdMassiveCorrection.Size = New System.Drawing.Size(132, 52)
        Me.CmdMassiveCorrection.TabIndex = 30
        Me.CmdMassiveCorrection.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdMassiveCorrection.UseVisualStyleBackColor = True
        '
        'Panel8
        '
        Me.Panel8.BackColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(126, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.Panel8.Controls.Add(Me.Label1)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(126, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.Panel8.Location = New System.Drawing.Point(0, 0)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(200, 42)
        Me.Panel8.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(18, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 26
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(126, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.Panel4.BackgroundImage = Global.Lorvivex.My.Resources.Resources.BackgroundRightblue
        Me.Panel4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel4.Location = New System.Drawing.Point(811, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(10, 762)
        Me.Panel4.TabIndex = 4
        '
        'pnlLeft
        '
        Me.pnlLeft.BackgroundImage = Global.Lorvivex.My.Resources.Resources.BackgroundLeftBlue
        Me.pnlLeft.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnlLeft.Controls.Add(Me.CmdSaveClient)
        Me.pnlLeft.Controls.Add(Me.CmdLoadClient)
        Me.pnlLeft.Controls.Add(Me.Panel6)
        Me.pnlLeft.Controls.Add(Me.Panel2)
        Me.pnlLeft.Controls.Add(Me.Panel1)
        Me.pnlLeft.Controls.Add(Me.Label3)
        Me.pnlLeft.Controls.Add(Me.CmdSave)
        Me.pnlLeft.Controls.Add(Me.CmdDeleteCorrection)
        Me.pnlLeft.Controls.Add(Me.CmdAddTerm)
        Me.pnlLeft.Controls.Add(Me.CmdAddCorrection)
        Me.pnlLeft.Controls.Add(Me.CmdDeleteTerm)
        Me.pnlLeft.Controls.Add(Me.CmdEditTerm)
        Me.pnlLeft.Controls.Add(Me.PictureBox1)
        Me.pnlLeft.Controls.Add(Me.cmdLoad)
        Me.pnlLeft.Controls.Add(Me.CmdEditCorrection)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(207, 762)
        Me.pnlLeft.TabIndex = 0
        '
        'CmdSaveClient
        '
        Me.CmdSaveClient.BackColor = System.Drawing.SystemColors.Control
        Me.CmdSaveClient.BackgroundImage = CType(resources.GetObject("CmdSaveClient.BackgroundImage"), System.Drawing.Image)
        Me.CmdSaveClient.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CmdSaveClient.FlatAppearance.BorderSize = 0
        Me.CmdSaveClient.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdSaveClient.ForeColor = System.Drawing.Color.White
        Me.CmdSaveClient.Image = CType(resources.GetObject("CmdSaveClient.Image"), System.Drawing.Image)
        Me.CmdSaveClient.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CmdSaveClient.Location = New System.Drawing.Point(44, 81)
        Me.CmdSaveClient.Name = "CmdSaveClient"
        Me.CmdSaveClient.Size = New System.Drawing.Size(157, 52)
        Me.CmdSaveClient.TabIndex = 30
        Me.CmdSaveClient.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdSaveClient.UseVisualStyleBackColor = True
        '
        'CmdLoadClient
        '
        Me.CmdLoadClient.BackColor = System.Drawing.SystemColors.Control
        Me.CmdLoadClient.BackgroundImage = CType(resources.GetObject("CmdLoadClient.BackgroundImage"), System.Drawing.Image)
        Me.CmdLoadClient.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CmdLoadClient.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.CmdLoadClient.FlatAppearance.BorderSize = 0
        Me.CmdLoadClient.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Red
        Me.CmdLoadClient.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CmdLoadClient.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdLoadClient.ForeColor = System.Drawing.Color.White
        Me.CmdLoadClient.Image = Global.Lorvivex.My.Resources.Resources.Book
        Me.CmdLoadClient.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CmdLoadClient.Location = New System.Drawing.Point(44, 23)
        Me.CmdLoadClient.Name = "CmdLoadClient"
        Me.CmdLoadClient.Size = New System.Drawing.Size(157, 52)
        Me.CmdLoadClient.TabIndex = 29
        Me.CmdLoadClient.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdLoadClient.UseVisualStyleBackColor = True
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.Color.Transparent
        Me.Panel6.Controls.Add(Me.CmdAcercaDe)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel6.Location = New System.Drawing.Point(0, 679)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(207, 83)
        Me.Panel6.TabIndex = 28
        '
        'CmdAcercaDe
        '
        Me.CmdAcercaDe.BackgroundImage = CType(resources.GetObject("CmdAcercaDe.BackgroundImage"), System.Drawing.Image)
        Me.CmdAcercaDe.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CmdAcercaDe.FlatAppearance.BorderSize = 0
        Me.CmdAcercaDe.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdAcercaDe.ForeColor = System.Drawing.Color.White
        Me.CmdAcercaDe.Image = Global.Lorvivex.My.Resources.Resources.information
        Me.CmdAcercaDe.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CmdAcercaDe.Location = New System.Drawing.Point(22, 15)
        Me.CmdAcercaDe.Name = "CmdAcercaDe"
        Me.CmdAcercaDe.Size = New System.Drawing.Size(157, 52)
        Me.CmdAcercaDe.TabIndex = 24
        Me.CmdAcercaDe.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdAcercaDe.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.BackgroundImage = CType(resources.GetObject("Panel2.BackgroundImage"), System.Drawing.Image)
        Me.Panel2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel2.Location = New System.Drawing.Point(-1, 347)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(209, 10)
        Me.Panel2.TabIndex = 27
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BackgroundImage = CType(resources.GetObject("Panel1.BackgroundImage"), System.Drawing.Image)
        Me.Panel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel1.Location = New System.Drawing.Point(-1, 158)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(209, 10)
        Me.Panel1.TabIndex = 26
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(103, 7)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(0, 13)
        Me.Label3.TabIndex = 25
        '
        'CmdSave
        '
        Me.CmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.CmdSave.BackgroundImage = CType(resources.GetObject("CmdSave.BackgroundImage"), System.Drawing.Image)
        Me.CmdSave.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CmdSave.FlatAppearance.BorderSize = 0
        Me.CmdSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdSave.ForeColor = System.Drawing.Color.White
        Me.CmdSave.Image = CType(resources.GetObject("CmdSave.Image"), System.Drawing.Image)
        Me.CmdSave.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CmdSave.Location = New System.Drawing.Point(22, 101)
        Me.CmdSave.Name = "CmdSave"
        Me.CmdSave.Size = New System.Drawing.Size(157, 52)
        Me.CmdSave.TabIndex = 23
        Me.CmdSave.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdSave.UseVisualStyleBackColor = True
        '
        'CmdDeleteCorrection
        '
        Me.CmdDeleteCorrection.BackgroundImage = CType(resources.GetObject("CmdDeleteCorrection.BackgroundImage"), System.Drawing.Image)
        Me.CmdDeleteCorrection.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CmdDeleteCorrection.FlatAppearance.BorderSize = 0
        Me.CmdDeleteCorrection.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdDeleteCorrection.ForeColor = System.Drawing.Color.White
        Me.CmdDeleteCorrection.Image = Global.Lorvivex.My.Resources.Resources.Delete
        Me.CmdDeleteCorrection.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CmdDeleteCorrection.Location = New System.Drawing.Point(22, 485)
        Me.CmdDeleteCorrection.Name = "CmdDeleteCorrection"
        Me.CmdDeleteCorrection.Size = New System.Drawing.Size(157, 52)
        Me.CmdDeleteCorrection.TabIndex = 22
        Me.CmdDeleteCorrection.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdDeleteCorrection.UseVisualStyleBackColor = True
        '
        'CmdAddTerm
        '
        Me.CmdAddTerm.BackgroundImage = CType(resources.GetObject("CmdAddTerm.BackgroundImage"), System.Drawing.Image)
        Me.CmdAddTerm.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CmdAddTerm.FlatAppearance.BorderSize = 0
        Me.CmdAddTerm.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdAddTerm.ForeColor = System.Drawing.Color.White
        Me.CmdAddTerm.Image = Global.Lorvivex.My.Resources.Resources.Add
        Me.CmdAddTerm.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CmdAddTerm.Location = New System.Drawing.Point(22, 232)
        Me.CmdAddTerm.Name = "CmdAddTerm"
        Me.CmdAddTerm.Size = New System.Drawing.Size(157, 52)
        Me.CmdAddTerm.TabIndex = 21
        Me.CmdAddTerm.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdAddTerm.UseVisualStyleBackColor = True
        '
        'CmdAddCorrection
        '
        Me.CmdAddCorrection.BackgroundImage = CType(resources.GetObject("CmdAddCorrection.BackgroundImage"), System.Drawing.Image)
        Me.CmdAddCorrection.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CmdAddCorrection.FlatAppearance.BorderSize = 0
        Me.CmdAddCorrection.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdAddCorrection.ForeColor = System.Drawing.Color.White
        Me.CmdAddCorrection.Image = Global.Lorvivex.My.Resources.Resources.Add
        Me.CmdAddCorrection.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CmdAddCorrection.Location = New System.Drawing.Point(22, 424)
        Me.CmdAddCorrection.Name = "CmdAddCorrection"
        Me.CmdAddCorrection.Size = New System.Drawing.Size(157, 52)
        Me.CmdAddCorrection.TabIndex = 20
        Me.CmdAddCorrection.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdAddCorrection.UseVisualStyleBackColor = True
        '
        'CmdDeleteTerm
        '
        Me.CmdDeleteTerm.BackgroundImage = CType(resources.GetObject("CmdDeleteTerm.BackgroundImage"), System.Drawing.Image)
        Me.CmdDeleteTerm.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CmdDeleteTerm.FlatAppearance.BorderSize = 0
        Me.CmdDeleteTerm.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdDeleteTerm.ForeColor = System.Drawing.Color.White
        Me.CmdDeleteTerm.Image = Global.Lorvivex.My.Resources.Resources.Delete
        Me.CmdDeleteTerm.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CmdDeleteTerm.Location = New System.Drawing.Point(22, 290)
        Me.CmdDeleteTerm.Name = "CmdDeleteTerm"
        Me.CmdDeleteTerm.Size = New System.Drawing.Size(157, 52)
        Me.CmdDeleteTerm.TabIndex = 19
        Me.CmdDeleteTerm.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdDeleteTerm.UseVisualStyleBackColor = True
        '
        'CmdEditTerm
        '
        Me.CmdEditTerm.BackgroundImage = CType(resources.GetObject("CmdEditTerm.BackgroundImage"), System.Drawing.Image)
        Me.CmdEditTerm.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CmdEditTerm.FlatAppearance.BorderSize = 0
        Me.CmdEditTerm.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdEditTerm.ForeColor = System.Drawing.Color.White
        Me.CmdEditTerm.Image = Global.Lorvivex.My.Resources.Resources.Edit2
        Me.CmdEditTerm.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CmdEditTerm.Location = New System.Drawing.Point(22, 174)
        Me.CmdEditTerm.Name = "CmdEditTerm"
        Me.CmdEditTerm.Size = New System.Drawing.Size(157, 52)
        Me.CmdEditTerm.TabIndex = 18
        Me.CmdEditTerm.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdEditTerm.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Location = New System.Drawing.Point(0, 557)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(207, 49)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 17
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Visible = False
        '
        'cmdLoad
        '
        Me.cmdLoad.BackColor = System.Drawing.SystemColors.Control
        Me.cmdLoad.BackgroundImage = CType(resources.GetObject("cmdLoad.BackgroundImage"), System.Drawing.Image)
        Me.cmdLoad.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdLoad.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.cmdLoad.FlatAppearance.BorderSize = 0
        Me.cmdLoad.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Red
        Me.cmdLoad.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cmdLoad.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdLoad.ForeColor = System.Drawing.Color.White
        Me.cmdLoad.Image = Global.Lorvivex.My.Resources.Resources.Book
        Me.cmdLoad.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdLoad.Location = New System.Drawing.Point(22, 43)
        Me.cmdLoad.Name = "cmdLoad"
        Me.cmdLoad.Size = New System.Drawing.Size(157, 52)
        Me.cmdLoad.TabIndex = 14
        Me.cmdLoad.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdLoad.UseVisualStyleBackColor = True
        '
        'CmdEditCorrection
        '
        Me.CmdEditCorrection.BackgroundImage = CType(resources.GetObject("CmdEditCorrection.BackgroundImage"), System.Drawing.Image)
        Me.CmdEditCorrection.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CmdEditCorrection.FlatAppearance.BorderSize = 0
        Me.CmdEditCorrection.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdEditCorrection.ForeColor = System.Drawing.Color.White
        Me.CmdEditCorrection.Image = Global.Lorvivex.My.Resources.Resources.Edit2
        Me.CmdEditCorrection.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CmdEditCorrection.Location = New System.Drawing.Point(22, 364)
        Me.CmdEditCorrection.Name = "CmdEditCorrection"
        Me.CmdEditCorrection.Size = New System.Drawing.Size(157, 52)
        Me.CmdEditCorrection.TabIndex = 15
        Me.CmdEditCorrection.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdEditCorrection.UseVisualStyleBackColor = True
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1028, 762)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlLeft)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.pnlMain.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.PnlLorvivexactions.ResumeLayout(False)
        Me.PnlLorvivexactions.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlLeft.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents cmdLoad As System.Windows.Forms.Button
    Friend WithEvents CmdEditCorrection As System.Windows.Forms.Button
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents CmdSave As System.Windows.Forms.Button
    Friend WithEvents CmdDeleteCorrection As System.Windows.Forms.Button
    Friend WithEvents CmdAddTerm As System.Windows.Forms.Button
    Friend WithEvents CmdAddCorrection As System.Windows.Forms.Button
    Friend WithEvents CmdDeleteTerm As System.Windows.Forms.Button
    Friend WithEvents CmdEditTerm As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MainGenericDictionaryEditor As Lorvivex.DigiIdentidad.EditorDeDiccionarios.UCGenericDictionary
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents MainCountriesDictionaryEditor As Lorvivex.DigiIdentidad.EditorDeDiccionarios.UCCountriesDictionary
    Friend WithEvents MainCapitalsDictionaryEditor As Lorvivex.DigiIdentidad.EditorDeDiccionarios.UCCapitalsDictionary
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents CmdAcercaDe As System.Windows.Forms.Button
    Friend WithEvents CmdSaveClient As System.Windows.Forms.Button
    Friend WithEvents CmdLoadClient As System.Windows.Forms.Button
    Friend WithEvents PnlLorvivexactions As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CmdMassiveCorrection As System.Windows.Forms.Button
    Public WithEvents txtChar2 As System.Windows.Forms.TextBox
    Public WithEvents txtChar1 As System.Windows.Forms.TextBox
    Friend WithEvents CmdRemoveSpaces As System.Windows.Forms.Button
    Friend WithEvents CmdCombineDicc As System.Windows.Forms.Button
    Friend WithEvents CmdListUnpairedCountries As System.Windows.Forms.Button
    Friend WithEvents MainCitiesCountryEditor As Lorvivex.DigiIdentidad.EditorDeDiccionarios.UCCitiesCountries
End Class
End Namespace
