Option Strict On
Option Explicit On



<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "14.0.0.0")>  _
Partial Friend NotInheritable Class OpcionesGeneral
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared defaultInstance As OpcionesGeneral = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New OpcionesGeneral()),OpcionesGeneral)
    
    Public Shared ReadOnly Property [Default]() As OpcionesGeneral
        Get
            Return defaultInstance
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property ActivarDebug() As Boolean
        Get
            Return CType(Me("ActivarDebug"),Boolean)
        End Get
        Set
            Me("ActivarDebug") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property ActivarAnimaciones() As Boolean
        Get
            Return CType(Me("ActivarAnimaciones"),Boolean)
        End Get
        Set
            Me("ActivarAnimaciones") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Vertical")>  _
    Public Property Skin() As EnumSkins
        Get
            Return CType(Me("Skin"),EnumSkins)
        End Get
        Set
            Me("Skin") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property ValidarDatos() As Boolean
        Get
            Return CType(Me("ValidarDatos"),Boolean)
        End Get
        Set
            Me("ValidarDatos") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property MostrarTodosLosCampos() As Boolean
        Get
            Return CType(Me("MostrarTodosLosCampos"),Boolean)
        End Get
        Set
            Me("MostrarTodosLosCampos") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
    Public Property CaraAMostrar() As Byte
        Get
            Return CType(Me("CaraAMostrar"),Byte)
        End Get
        Set
            Me("CaraAMostrar") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property Culture() As String
        Get
            Return CType(Me("Culture"),String)
        End Get
        Set
            Me("Culture") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("No")>  _
    Public Property Autoprocesar() As String
        Get
            Return CType(Me("Autoprocesar"),String)
        End Get
        Set
            Me("Autoprocesar") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Renombrar")>  _
    Public Property Duplicados() As String
        Get
            Return CType(Me("Duplicados"),String)
        End Get
        Set
            Me("Duplicados") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property ImprimirAutomaticamente() As Boolean
        Get
            Return CType(Me("ImprimirAutomaticamente"),Boolean)
        End Get
        Set
            Me("ImprimirAutomaticamente") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property ModoEscanIdentidad() As Boolean
        Get
            Return CType(Me("ModoEscanIdentidad"),Boolean)
        End Get
        Set
            Me("ModoEscanIdentidad") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property AbrirVisorDNI() As Boolean
        Get
            Return CType(Me("AbrirVisorDNI"),Boolean)
        End Get
        Set
            Me("AbrirVisorDNI") = value
        End Set
    End Property
End Class
