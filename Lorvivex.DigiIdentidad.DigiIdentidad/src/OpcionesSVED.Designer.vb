Option Strict On
Option Explicit On



<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "15.7.0.0")>  _
Partial Friend NotInheritable Class OpcionesSVED
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared defaultInstance As OpcionesSVED = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New OpcionesSVED()),OpcionesSVED)
    
    Public Shared ReadOnly Property [Default]() As OpcionesSVED
        Get
            Return defaultInstance
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property Activado() As Boolean
        Get
            Return CType(Me("Activado"),Boolean)
        End Get
        Set
            Me("Activado") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property ProcesarTodos() As Boolean
        Get
            Return CType(Me("ProcesarTodos"),Boolean)
        End Get
        Set
            Me("ProcesarTodos") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property ProcesarExtranjeros() As Boolean
        Get
            Return CType(Me("ProcesarExtranjeros"),Boolean)
        End Get
        Set
            Me("ProcesarExtranjeros") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property ProcesarConfirmar() As Boolean
        Get
            Return CType(Me("ProcesarConfirmar"),Boolean)
        End Get
        Set
            Me("ProcesarConfirmar") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property ValidarUnoaUno() As Boolean
        Get
            Return CType(Me("ValidarUnoaUno"),Boolean)
        End Get
        Set
            Me("ValidarUnoaUno") = value
        End Set
    End Property
End Class
