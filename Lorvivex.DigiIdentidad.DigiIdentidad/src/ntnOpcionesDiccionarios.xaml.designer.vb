<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ntnOpcionesDiccionarios
    Inherits System.Windows.Controls.UserControl
    Implements System.Windows.Markup.IComponentConnector
    
    '''<summary>
    '''pnlPrincipal Name Field
    '''</summary>
    Friend WithEvents pnlPrincipal As Global.System.Windows.Controls.DockPanel
    
    '''<summary>
    '''pnlBotoneraInferior Name Field
    '''</summary>
    Friend WithEvents pnlBotoneraInferior As Global.System.Windows.Controls.DockPanel
    
    '''<summary>
    '''btnCancelCambios Name Field
    '''</summary>
    Friend WithEvents btnCancelCambios As Global.System.Windows.Controls.Button
    
    '''<summary>
    '''Image1 Name Field
    '''</summary>
    Friend WithEvents Image1 As Global.System.Windows.Controls.Image
    
    '''<summary>
    '''btnLimpiarDicionarios Name Field
    '''</summary>
    Friend WithEvents btnLimpiarDicionarios As Global.System.Windows.Controls.Button
    
    '''<summary>
    '''ImageLimpiarDiccionarios Name Field
    '''</summary>
    Friend WithEvents ImageLimpiarDiccionarios As Global.System.Windows.Controls.Image
    
    '''<summary>
    '''TextBlockRestaurarDiccionarios Name Field
    '''</summary>
    Friend WithEvents TextBlockRestaurarDiccionarios As Global.System.Windows.Controls.TextBlock
    
    '''<summary>
    '''TextBlockMostraraUnaInterfaz Name Field
    '''</summary>
    Friend WithEvents TextBlockMostraraUnaInterfaz As Global.System.Windows.Controls.TextBlock
    
    '''<summary>
    '''TextBlockSiHaUtilizado Name Field
    '''</summary>
    Friend WithEvents TextBlockSiHaUtilizado As Global.System.Windows.Controls.TextBlock
    
    '''<summary>
    '''btnAbrirDiccionarios Name Field
    '''</summary>
    Friend WithEvents btnAbrirDiccionarios As Global.System.Windows.Controls.Button
    
    '''<summary>
    '''lblAbrirDiccionarios Name Field
    '''</summary>
    Friend WithEvents lblAbrirDiccionarios As Global.System.Windows.Controls.Label
    
    '''<summary>
    '''lblDescartar Name Field
    '''</summary>
    Friend WithEvents lblDescartar As Global.System.Windows.Controls.Label
    
    '''<summary>
    '''ContenedorSuperior Name Field
    '''</summary>
    Friend WithEvents ContenedorSuperior As Global.System.Windows.Controls.StackPanel
    
    '''<summary>
    '''Titulo Name Field
    '''</summary>
    Friend WithEvents Titulo As Global.System.Windows.Controls.StackPanel
    
    '''<summary>
    '''LabelDiccionarios Name Field
    '''</summary>
    Friend WithEvents LabelDiccionarios As Global.System.Windows.Controls.Label
    
    '''<summary>
    '''vbprincipal Name Field
    '''</summary>
    Friend WithEvents vbprincipal As Global.System.Windows.Controls.Viewbox
    
    '''<summary>
    '''chkNoUsarDiccionarios Name Field
    '''</summary>
    Friend WithEvents chkNoUsarDiccionarios As Global.System.Windows.Controls.CheckBox
    
    '''<summary>
    '''TextBlockSiSeTilda Name Field
    '''</summary>
    Friend WithEvents TextBlockSiSeTilda As Global.System.Windows.Controls.TextBlock
    
    '''<summary>
    '''chkConfirmarTerminos Name Field
    '''</summary>
    Friend WithEvents chkConfirmarTerminos As Global.System.Windows.Controls.CheckBox
    
    '''<summary>
    '''TextBlockSolicitaInformacion Name Field
    '''</summary>
    Friend WithEvents TextBlockSolicitaInformacion As Global.System.Windows.Controls.TextBlock
    
    '''<summary>
    '''TextBlocksiSeHabilita Name Field
    '''</summary>
    Friend WithEvents TextBlocksiSeHabilita As Global.System.Windows.Controls.TextBlock
    
    '''<summary>
    '''chkConfirmarCorrecciones Name Field
    '''</summary>
    Friend WithEvents chkConfirmarCorrecciones As Global.System.Windows.Controls.CheckBox
    
    '''<summary>
    '''TextBlockSeDebeMarcar Name Field
    '''</summary>
    Friend WithEvents TextBlockSeDebeMarcar As Global.System.Windows.Controls.TextBlock
    
    '''<summary>
    '''RunTrateDe Name Field
    '''</summary>
    Friend WithEvents RunTrateDe As Global.System.Windows.Documents.Run
    
    '''<summary>
    '''TextBlockComoCorreccion Name Field
    '''</summary>
    Friend WithEvents TextBlockComoCorreccion As Global.System.Windows.Controls.TextBlock
    
    '''<summary>
    '''chkConfirmarNoSeleccion Name Field
    '''</summary>
    Friend WithEvents chkConfirmarNoSeleccion As Global.System.Windows.Controls.CheckBox
    
    '''<summary>
    '''TextBlockNoMostrarInformacion Name Field
    '''</summary>
    Friend WithEvents TextBlockNoMostrarInformacion As Global.System.Windows.Controls.TextBlock
    
    '''<summary>
    '''BlockSeDebeMarcar Name Field
    '''</summary>
    Friend WithEvents BlockSeDebeMarcar As Global.System.Windows.Controls.TextBlock
    
    '''<summary>
    '''TextBlockEstaOpcion Name Field
    '''</summary>
    Friend WithEvents TextBlockEstaOpcion As Global.System.Windows.Controls.TextBlock
    
    Private _contentLoaded As Boolean
    
    '''<summary>
    '''InitializeComponent
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")>  _
    Public Sub InitializeComponent() Implements System.Windows.Markup.IComponentConnector.InitializeComponent
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        Dim resourceLocater As System.Uri = New System.Uri("/Lorvivex.DigiIdentidad.DigiIdentidad;component/usercontrols/opciones/ntnopcionesdiccio"& _ 
                "narios.xaml", System.UriKind.Relative)
        
        System.Windows.Application.LoadComponent(Me, resourceLocater)
    End Sub
    
    <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never),  _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1033:InterfaceMethodsShouldBeCallableByChildTypes"),  _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity"),  _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")>  _
    Public Sub Connect(ByVal connectionId As Integer, ByVal target As Object) Implements System.Windows.Markup.IComponentConnector.Connect
        If (connectionId = 1) Then
            Me.pnlPrincipal = CType(target,System.Windows.Controls.DockPanel)
            Return
        End If
        If (connectionId = 2) Then
            Me.pnlBotoneraInferior = CType(target,System.Windows.Controls.DockPanel)
            Return
        End If
        If (connectionId = 3) Then
            Me.btnCancelCambios = CType(target,System.Windows.Controls.Button)
            AddHandler Me.btnCancelCambios.MouseEnter, New System.Windows.Input.MouseEventHandler(AddressOf Me.btnCancelCambios_MouseEnter)
            AddHandler Me.btnCancelCambios.MouseLeave, New System.Windows.Input.MouseEventHandler(AddressOf Me.btnCancelCambios_MouseLeave)
            AddHandler Me.btnCancelCambios.Click, New System.Windows.RoutedEventHandler(AddressOf Me.CancelarCambios_Click)
            Return
        End If
        If (connectionId = 4) Then
            Me.Image1 = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 5) Then
            Me.btnLimpiarDicionarios = CType(target,System.Windows.Controls.Button)
            AddHandler Me.btnLimpiarDicionarios.Click, New System.Windows.RoutedEventHandler(AddressOf Me.LimpiarDiccionarios_Click)
            AddHandler Me.btnLimpiarDicionarios.MouseEnter, New System.Windows.Input.MouseEventHandler(AddressOf Me.btnLimpiarDicionarios_MouseEnter)
            AddHandler Me.btnLimpiarDicionarios.MouseLeave, New System.Windows.Input.MouseEventHandler(AddressOf Me.btnLimpiarDicionarios_MouseLeave)
            Return
        End If
        If (connectionId = 6) Then
            Me.ImageLimpiarDiccionarios = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 7) Then
            Me.TextBlockRestaurarDiccionarios = CType(target,System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 8) Then
            Me.TextBlockMostraraUnaInterfaz = CType(target,System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 9) Then
            Me.TextBlockSiHaUtilizado = CType(target,System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 10) Then
            Me.btnAbrirDiccionarios = CType(target,System.Windows.Controls.Button)
            AddHandler Me.btnAbrirDiccionarios.MouseEnter, New System.Windows.Input.MouseEventHandler(AddressOf Me.btnAbrirDiccionarios_MouseEnter)
            AddHandler Me.btnAbrirDiccionarios.MouseLeave, New System.Windows.Input.MouseEventHandler(AddressOf Me.btnAbrirDiccionarios_MouseLeave)
            AddHandler Me.btnAbrirDiccionarios.Click, New System.Windows.RoutedEventHandler(AddressOf Me.btnAbrirDiccionarios_Click)
            Return
        End If
        If (connectionId = 11) Then
            Me.lblAbrirDiccionarios = CType(target,System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 12) Then
            Me.lblDescartar = CType(target,System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 13) Then
            Me.ContenedorSuperior = CType(target,System.Windows.Controls.StackPanel)
            Return
        End If
        If (connectionId = 14) Then
            Me.Titulo = CType(target,System.Windows.Controls.StackPanel)
            AddHandler Me.Titulo.MouseLeftButtonDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.pnlTitulo_MouseLeftButtonDown)
            AddHandler Me.Titulo.MouseEnter, New System.Windows.Input.MouseEventHandler(AddressOf Me.pnlTitulo_MouseEnter)
            AddHandler Me.Titulo.MouseLeave, New System.Windows.Input.MouseEventHandler(AddressOf Me.pnlTitulo_MouseLeave)
            Return
        End If
        If (connectionId = 15) Then
            Me.LabelDiccionarios = CType(target,System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 16) Then
            Me.vbprincipal = CType(target,System.Windows.Controls.Viewbox)
            Return
        End If
        If (connectionId = 17) Then
            Me.chkNoUsarDiccionarios = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.chkNoUsarDiccionarios.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.chkNoUsarDiccionarios_Checked)
            AddHandler Me.chkNoUsarDiccionarios.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.chkNoUsarDiccionarios_Unchecked)
            Return
        End If
        If (connectionId = 18) Then
            Me.TextBlockSiSeTilda = CType(target,System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 19) Then
            Me.chkConfirmarTerminos = CType(target,System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 20) Then
            Me.TextBlockSolicitaInformacion = CType(target,System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 21) Then
            Me.TextBlocksiSeHabilita = CType(target,System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 22) Then
            Me.chkConfirmarCorrecciones = CType(target,System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 23) Then
            Me.TextBlockSeDebeMarcar = CType(target,System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 24) Then
            Me.RunTrateDe = CType(target,System.Windows.Documents.Run)
            Return
        End If
        If (connectionId = 25) Then
            Me.TextBlockComoCorreccion = CType(target,System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 26) Then
            Me.chkConfirmarNoSeleccion = CType(target,System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 27) Then
            Me.TextBlockNoMostrarInformacion = CType(target,System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 28) Then
            Me.BlockSeDebeMarcar = CType(target,System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 29) Then
            Me.TextBlockEstaOpcion = CType(target,System.Windows.Controls.TextBlock)
            Return
        End If
        Me._contentLoaded = true
    End Sub
End Class
