Option Strict On
Option Explicit On



<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0")>  _
Partial Friend NotInheritable Class OpcionesVentana
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared defaultInstance As OpcionesVentana = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New OpcionesVentana()),OpcionesVentana)
    
    Public Shared ReadOnly Property [Default]() As OpcionesVentana
        Get
            Return defaultInstance
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("CenterScreen")>  _
    Public Property PosicionVentana() As Global.System.Windows.WindowStartupLocation
        Get
            Return CType(Me("PosicionVentana"),Global.System.Windows.WindowStartupLocation)
        End Get
        Set
            Me("PosicionVentana") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("100")>  _
    Public Property PosicionVentanaX() As Double
        Get
            Return CType(Me("PosicionVentanaX"),Double)
        End Get
        Set
            Me("PosicionVentanaX") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("100")>  _
    Public Property PosicionVentanaY() As Double
        Get
            Return CType(Me("PosicionVentanaY"),Double)
        End Get
        Set
            Me("PosicionVentanaY") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Maximized")>  _
    Public Property EstadoVentana() As Global.System.Windows.WindowState
        Get
            Return CType(Me("EstadoVentana"),Global.System.Windows.WindowState)
        End Get
        Set
            Me("EstadoVentana") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property GuardarUltimosValores() As Boolean
        Get
            Return CType(Me("GuardarUltimosValores"),Boolean)
        End Get
        Set
            Me("GuardarUltimosValores") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property MinimizarCinta() As Boolean
        Get
            Return CType(Me("MinimizarCinta"),Boolean)
        End Get
        Set
            Me("MinimizarCinta") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property MostrarMenuAccesoRapido() As Boolean
        Get
            Return CType(Me("MostrarMenuAccesoRapido"),Boolean)
        End Get
        Set
            Me("MostrarMenuAccesoRapido") = value
        End Set
    End Property
End Class
